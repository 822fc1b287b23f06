/*
 * Drives the configurator's service buttons against a service registered by the test helpers. It
 * covers start, test and stop; disabling through the use-service box; refusal when the service is
 * missing or unconfigured; and the refusal shown when the window opens while the service runs.
 * Configured returns a configured form with its messages cleared, so each test asserts only its
 * own boxes, in order. ServiceProcesses and the Start value under ServiceKey show the outcome
 * outside the form.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Xunit;
using static UpdateConfig.Tests.Configurator;

namespace UpdateConfig.Tests
{
    /// <summary>The service buttons, against the service stand-in registered as its installer does.</summary>
    [Collection(StandIns.Name)]
    public class ServiceTests
    {
        /// <summary>A configured window with the SQL stand-in's login and the service registered.</summary>
        private static UpdateAppConfig Configured()
        {
            SqlStandIn.Start();
            Fresh();
            RegisterService();
            UpdateAppConfig form = Open();
            Get<TextBox>(form, "txtPassword").Text = SqlStandIn.Password;
            AddProcess(form, "notepad");
            Click(form, "btnConfigure");
            // Configure's own messages are dropped so that the lists below begin with each test's
            // first button.
            Ui.Messages.Clear();
            return form;
        }

        [Fact]
        public void Start_test_and_stop_the_service()
        {
            Ui.Run(StartTestStop);
        }

        private static void StartTestStop()
        {
            UpdateAppConfig form = Configured();
            // Before Start, the service test refuses with its own message, which is the first
            // entry of the later list.
            Click(form, "btntestService");
            Assert.Equal(new[] { "Please start the service before testing the connection" }, Ui.Messages);
            Click(form, "btnStartService");
            Assert.Single(ServiceProcesses());
            // The Start value is 2 after starting and 4 when disabled below, the values the
            // Windows service registry key uses for automatic and disabled.
            Assert.Equal(2, Value(ServiceKey, "Start"));
            Click(form, "btnTestConnection");
            // Waits for the service to listen on the port shown in txtPort before testing it.
            SqlStandIn.WaitForPort(int.Parse(Get<TextBox>(form, "txtPort").Text));
            Click(form, "btntestService");
            Click(form, "btnStopService");
            Assert.Equal(new[] { "Please start the service before testing the connection", "Started Successfully",
                "Database Connection Succeeded", "Service Connection Succeeded", "Service stopped" }, Ui.Messages);
            Assert.Empty(ServiceProcesses());
        }

        [Fact]
        public void Unchecking_use_service_stops_and_disables_it()
        {
            Ui.Run(DisableService);
        }

        private static void DisableService()
        {
            UpdateAppConfig form = Configured();
            Click(form, "btnStartService");
            Get<CheckBox>(form, "chkEnableDisabled").Checked = false;
            // Unchecking both stops the running process and sets Start to 4.
            Assert.Empty(ServiceProcesses());
            Assert.Equal(4, Value(ServiceKey, "Start"));
            Assert.False(Get<Button>(form, "btnStartService").Enabled);
            Assert.False(Get<Button>(form, "btnStopService").Enabled);
            Get<CheckBox>(form, "chkEnableDisabled").Checked = true;
            Assert.Equal(2, Value(ServiceKey, "Start"));
            Assert.True(Get<Button>(form, "btnStartService").Enabled);
        }

        [Fact]
        public void Service_buttons_need_an_installed_and_configured_service()
        {
            Ui.Run(NotReady);
        }

        private static void NotReady()
        {
            Fresh();
            UpdateAppConfig form = Open();
            // This click, before registration, gives the does-not-exist message. The next one,
            // after registration but with no Configure, asks for Configure.
            Click(form, "btnStartService");
            RegisterService();
            Click(form, "btnStartService");
            Assert.Equal(new[] { "The 'FENROTOR Process Monitor Service' service does not exist.", "Press Configure first" }, Ui.Messages);
            Assert.Empty(ServiceProcesses());
        }

        [Fact]
        public void Opening_while_the_service_runs_shows_its_licence_refusal_and_closes()
        {
            Ui.Run(LicenceRefused);
        }

        private static void LicenceRefused()
        {
            Fresh();
            RegisterService();
            // The service is started directly rather than through the form, and its port 2005 is
            // awaited before the window opens.
            new System.ServiceProcess.ServiceController { ServiceName = ServiceName }.Start();
            SqlStandIn.WaitForPort(2005);
            UpdateAppConfig form = new UpdateAppConfig();
            // Show can throw ObjectDisposedException when the form closes itself while opening, so
            // that exception is ignored.
            try
            {
                form.Show();
            }
            catch (ObjectDisposedException)
            {
            }
            // Pumping lets the message box and the form's closing run before the asserts.
            Ui.Pump(300);
            Assert.Contains("No license file is found or it is invalid. Contact FENROTOR World.", Ui.Messages);
            Assert.True(form.IsDisposed);
            // The service is stopped here because this test does not use the form's stop button.
            StopService();
        }
    }
}
