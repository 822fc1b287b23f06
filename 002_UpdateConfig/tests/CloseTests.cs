/*
 * Drives the configurator's Cancel button as a user would, through the Configurator helpers inside
 * Ui.Run, and checks which exit question was recorded in Ui.Messages, whether the form closed, and
 * what priority reached the service process and the registry. Both tests start from Fresh, so no
 * Configured flag or stored priority survives from another test.
 */
using System.Diagnostics;
using System.Windows.Forms;
using Xunit;
using static UpdateConfig.Tests.Configurator;

namespace UpdateConfig.Tests
{
    /// <summary>Exit asks according to what was done, and stores the service's priority.</summary>
    [Collection(StandIns.Name)]
    public class CloseTests
    {
        [Fact]
        public void Exit_asks_by_what_was_done_and_stays_open_on_no()
        {
            Ui.Run(ExitQuestions);
        }

        private static void ExitQuestions()
        {
            Fresh();
            UpdateAppConfig form = Open();
            // Answering No to every question keeps the form open at each exit attempt.
            Ui.Answer = DialogResult.No;
            Click(form, "btn_Cancel");
            Assert.False(form.IsDisposed);
            AddProcess(form, "notepad");
            Click(form, "btnConfigure");
            Click(form, "btn_Cancel");
            Assert.False(form.IsDisposed);
            Assert.Equal(new[] { "Do you want to Exit without Configure, Start Service, Test DB Connection and Test Service Connection?",
                "Configured Successfully. Currently Running On Port: " + Get<TextBox>(form, "txtPort").Text + " ",
                "Do you want to Exit without Start Service, Test DB Connection and Test Service Connection?" }, Ui.Messages);
            // No priority is stored because answering No returns before the registry step.
            Assert.Null(Value(SoftwareKey + @"\ServicePriority", "iProcPriority"));
        }

        [Fact]
        public void Exit_sets_and_stores_the_priority_of_the_running_service()
        {
            Ui.Run(ExitSetsPriority);
        }

        private static void ExitSetsPriority()
        {
            Fresh();
            RegisterService();
            UpdateAppConfig form = Open();
            AddProcess(form, "notepad");
            Click(form, "btnConfigure");
            Click(form, "btnStartService");
            // Index 1 should become BelowNormal on the service process and be stored as the number
            // 1.
            Get<ComboBox>(form, "cmbProcessPriority").SelectedIndex = 1;
            Click(form, "btn_Cancel");
            Assert.True(form.IsDisposed);
            Assert.Contains("Do you want to Exit without Test DB Connection and Test Service Connection?", Ui.Messages);
            Process service = Assert.Single(ServiceProcesses());
            Assert.Equal(ProcessPriorityClass.BelowNormal, service.PriorityClass);
            Assert.Equal(1, Value(SoftwareKey + @"\ServicePriority", "iProcPriority"));
            StopService();
        }
    }
}
