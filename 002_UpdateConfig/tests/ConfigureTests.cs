/*
 * Checks the Configure button end to end: after filling the grids and connection fields on a
 * freshly reset install, it reads back Processes.xml, the service's config file, the
 * configurator's own config and the Configured registry flag. A second test switches the database
 * choice to Windows authentication and then to Access and checks which connection string becomes
 * the default; a third shows that Configure with no processes only asks for them. Each body runs
 * inside Ui.Run, and the shared xUnit collection keeps these tests from running in parallel with
 * others using the same registry and files.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Xceed.Grid;
using Xunit;
using static UpdateConfig.Tests.Configurator;

namespace UpdateConfig.Tests
{
    /// <summary>Configure writes Processes.xml, the service's config and its own.</summary>
    [Collection(StandIns.Name)]
    public class ConfigureTests
    {
        private static XmlDocument Load(string file)
        {
            XmlDocument document = new XmlDocument();
            document.Load(file);
            return document;
        }

        private static string Select(XmlDocument document, string path)
        {
            // Attribute nodes carry their text in Value, while element nodes have a null Value, so
            // the fallback reads InnerText; a missing path makes SelectSingleNode return null and
            // the test fails with an exception.
            return document.SelectSingleNode(path).Value ?? document.SelectSingleNode(path).InnerText;
        }

        [Fact]
        public void Configure_writes_the_processes_and_both_config_files()
        {
            Ui.Run(ConfigureWrites);
        }

        private static void ConfigureWrites()
        {
            Fresh();
            UpdateAppConfig form = Open();
            GridControl processes = Get<GridControl>(form, "gridSetProcesses");
            DataRow row = processes.DataRows.AddNew();
            // Ampersands and apostrophes check that values survive being written to XML, and the
            // .exe suffix is expected to be dropped in the file.
            row.Cells["Process Name"].Value = "R&D's notepad.exe";
            row.Cells["Windows Title"].Value = "Tom & Jerry's";
            row.Cells["Project"].Value = true;
            row.Cells["Use Title"].Value = false;
            // The timeout is entered in minutes, so 90 is expected back as the time span 01:30:00.
            row.Cells["Idle Time Timeout"].Value = "90";
            row.EndEdit();
            Get<CheckBox>(form, "ckBClientUpdationOption").Checked = true;
            GridControl times = Get<GridControl>(form, "gridUpdationTime");
            times.DataRows.AddNew().Cells[0].Value = "08:30";
            Get<TextBox>(form, "txtIPAddress").Text = "configured-host";
            Get<TextBox>(form, "txtPort").Text = "2030";
            // The password typed here is expected verbatim in the SQL Server connection string.
            Get<TextBox>(form, "txtPassword").Text = "Pass-2";
            Click(form, "btnConfigure");

            Assert.Contains("Configured Successfully. Currently Running On Port: 2030 ", Ui.Messages);
            XmlDocument list = Load(ProcessesFile);
            Assert.Equal("R&D's notepad", Select(list, "/ProcessList/Process/ProcessName"));
            Assert.Equal("Tom & Jerry's", Select(list, "/ProcessList/Process/ProcessTitleName"));
            Assert.Equal("True", Select(list, "/ProcessList/Process/ProjectOption"));
            Assert.Equal("01:30:00", Select(list, "/ProcessList/Process/IdleTimeTimeout"));
            Assert.Equal("True", Select(list, "/ProcessList/UpdationTimeCheck"));
            Assert.Equal("08:30", Select(list, "/ProcessList/UpdationTimes/Time"));

            XmlDocument service = Load(ServiceConfig);
            Assert.Equal("http://configured-host:2030/ProcessService", Select(service, "//system.serviceModel/services/service/endpoint/@address"));
            Assert.Equal("http://configured-host:2030/ProcessService", Select(service, "//appSettings/add/@value"));
            // The service's log file is expected to point into the folder the program runs from.
            Assert.Equal(Ui.Folder + "ProcessService.log", Select(service, "//userSettings/log4net/appender/file/@value"));
            Assert.Equal("server=localhost;Initial Catalog=FlexReport;User ID=sa;Password=Pass-2;Integrated Security=false;",
                Select(service, "//connectionStrings/add[@name='ConnectionStringServer']/@connectionString"));
            Assert.Equal("ConnectionStringServer", Select(service, "//dataConfiguration/@defaultDatabase"));
            // This is the setting GetServiceURL reads back, so both config files must carry the
            // same address.
            Assert.Equal("http://configured-host:2030/ProcessService", Select(Load(OwnConfig), "//applicationSettings/RenvaZo.Properties.Settings/setting/value"));
            Assert.Equal("true", Value(SoftwareKey + @"\Configured", "Configure"));
        }

        [Fact]
        public void Windows_authentication_and_access_choices_write_their_own_connection()
        {
            Ui.Run(OtherDatabases);
        }

        private static void OtherDatabases()
        {
            Fresh();
            UpdateAppConfig form = Open();
            AddProcess(form, "calc");
            Get<CheckBox>(form, "OptWindows").Checked = true;
            // Choosing Windows authentication disables the user id box, and the written string
            // uses integrated security with no credentials.
            Assert.False(Get<TextBox>(form, "txtUserID").Enabled);
            Click(form, "btnConfigure");
            XmlDocument service = Load(ServiceConfig);
            Assert.Equal("server=localhost;Initial Catalog=FlexReport;Integrated Security=true;",
                Select(service, "//connectionStrings/add[@name='Connectionstring']/@connectionString"));
            Assert.Equal("Connectionstring", Select(service, "//dataConfiguration/@defaultDatabase"));

            Get<CheckBox>(form, "rdoAccess").Checked = true;
            // The database choices exclude each other, and the SQL Server group is disabled once
            // Access is chosen.
            Assert.False(Get<CheckBox>(form, "rdoSqlServer").Checked);
            Assert.False(Get<Control>(form, "grpSqlServer").Enabled);
            Assert.Equal(@"C:\Program Files\FENROTOR World\FENROTOR FlexReport\FENROTORFlexReport.NET.mdb", Get<TextBox>(form, "txtmdbPath").Text);
            Get<TextBox>(form, "txtmdbPath").Text = "/data/FlexReport.mdb";
            Click(form, "btnConfigure");
            service = Load(ServiceConfig);
            Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=/data/FlexReport.mdb",
                Select(service, "//connectionStrings/add[@name='ConnectionstringAccess']/@connectionString"));
            Assert.Equal("ConnectionstringAccess", Select(service, "//dataConfiguration/@defaultDatabase"));
        }

        [Fact]
        public void Configure_without_processes_asks_for_them_and_writes_nothing()
        {
            Ui.Run(NothingToConfigure);
        }

        private static void NothingToConfigure()
        {
            Fresh();
            Click(Open(), "btnConfigure");
            Assert.Equal(new[] { "Please give the process names" }, Ui.Messages);
            Assert.False(File.Exists(ProcessesFile));
            // Without processes nothing is written, so neither Processes.xml nor the Configured
            // flag exists afterwards.
            Assert.Null(Value(SoftwareKey + @"\Configured", "Configure"));
        }
    }
}
