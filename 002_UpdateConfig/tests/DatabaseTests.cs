/*
 * Drives the configurator's database page through its buttons: listing servers, connecting to list
 * databases, testing the connection and editing the project list. The message boxes that Ui
 * answers are collected in Ui.Messages. The SQL Server cases log in with SqlStandIn's user and
 * password, while the Access case builds a SQLite file from the shipped schema script. Each case
 * starts from Fresh and Open. ConfigureAndTestConnection presses Configure before the test because
 * the test refuses to run on an unconfigured window, as TestBeforeConfigure shows.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Xceed.Grid;
using Xunit;
using static UpdateConfig.Tests.Configurator;

namespace UpdateConfig.Tests
{
    /// <summary>The SQL Server list, the connection test and the project list, against the SQL Server stand-in and an Access database file.</summary>
    [Collection(StandIns.Name)]
    public class DatabaseTests
    {
        /// <summary>A fresh configurator with SQL authentication set to the stand-in's user.</summary>
        private static UpdateAppConfig OpenWithSqlLogin(string password)
        {
            // Start returns at once when the server is already running, so every test may call it.
            SqlStandIn.Start();
            Fresh();
            UpdateAppConfig form = Open();
            Get<TextBox>(form, "txtUserID").Text = SqlStandIn.User;
            Get<TextBox>(form, "txtPassword").Text = password;
            return form;
        }

        /// <summary>Configures, then tests the database connection, keeping only the test's messages.</summary>
        private static void ConfigureAndTestConnection(UpdateAppConfig form)
        {
            Click(form, "btnConfigure");
            // Clearing here drops whatever Configure reported, so the assertions see only the
            // connection test's boxes.
            Ui.Messages.Clear();
            Click(form, "btnTestConnection");
        }

        [Fact]
        public void Refresh_lists_the_server_and_connect_lists_its_databases()
        {
            Ui.Run(RefreshAndConnect);
        }

        private static void RefreshAndConnect()
        {
            UpdateAppConfig form = OpenWithSqlLogin(SqlStandIn.Password);
            Click(form, "btnRefreshServer");
            ComboBox servers = Get<ComboBox>(form, "cmbDataServer");
            // The refreshed server list is expected to contain this machine's name.
            Assert.Contains(System.Environment.MachineName, servers.Items.Cast<object>().Select(o => o.ToString()));
            Assert.True(Get<Button>(form, "btnConnectServer").Enabled);
            servers.Text = System.Environment.MachineName;
            Click(form, "btnConnectServer");
            Assert.Equal(new[] { "FlexReport" }, Get<ComboBox>(form, "cmbDBName").Items.Cast<object>().Select(o => o.ToString()));
            Assert.Empty(Ui.Messages);
        }

        [Fact]
        public void Test_db_connection_succeeds_for_the_configured_login_and_shows_the_error_of_a_wrong_one()
        {
            Ui.Run(TestConnection);
        }

        private static void TestConnection()
        {
            UpdateAppConfig form = OpenWithSqlLogin(SqlStandIn.Password);
            // Every Configure in these tests comes after a process row has been added with
            // AddProcess.
            AddProcess(form, "notepad");
            ConfigureAndTestConnection(form);
            Assert.Equal(new[] { "Database Connection Succeeded" }, Ui.Messages);

            // Only the password changes, so the second test's single message should be the
            // server's login failure for the same user.
            Get<TextBox>(form, "txtPassword").Text = "wrong";
            ConfigureAndTestConnection(form);
            Assert.StartsWith("Login failed for user 'sa'.", Assert.Single(Ui.Messages));
        }

        [Fact]
        public void Test_db_connection_before_configure_asks_for_it()
        {
            Ui.Run(TestBeforeConfigure);
        }

        private static void TestBeforeConfigure()
        {
            Fresh();
            Click(Open(), "btnTestConnection");
            Assert.Equal(new[] { "Press Configure first" }, Ui.Messages);
        }

        [Fact]
        public void Project_list_loads_from_tblProjects_and_configure_adds_new_names()
        {
            Ui.Run(ProjectList);
        }

        private static void ProjectList()
        {
            UpdateAppConfig form = OpenWithSqlLogin(SqlStandIn.Password);
            // The NOT EXISTS guard makes the insert a no-op when Bridge is already there, so
            // repeated calls leave a single Bridge row.
            SqlStandIn.Execute("INSERT INTO tblProjects(Project) SELECT @Project WHERE NOT EXISTS (SELECT 1 FROM tblProjects WHERE Project=@Project)", "Bridge");
            AddProcess(form, "notepad");
            Click(form, "btnConfigure");
            Get<CheckBox>(form, "ckBProjectListOption").Checked = true;
            GridControl projects = Get<GridControl>(form, "gridProjectList");
            Assert.Contains("Bridge", projects.DataRows.Select(r => r.Cells[0].Value));
            // A random six-character suffix makes the name new each time, so the count of exactly
            // one below reflects Configure's own insert.
            string name = "Tunnel " + System.Guid.NewGuid().ToString("N").Substring(0, 6);
            // Row index DataRows.Count is passed, which is one past the last data row.
            Type(projects, projects.DataRows.Count, "column1", name);
            Press("Return");
            Click(form, "btnConfigure");
            Assert.Equal(1, SqlStandIn.Execute("SELECT COUNT(*) FROM tblProjects WHERE Project=@Project", name));
            form.Close();

            // A fresh window is opened after the old one has closed, so the name must be read back
            // from storage.
            UpdateAppConfig reopened = Open();
            Assert.Contains(name, Get<GridControl>(reopened, "gridProjectList").DataRows.Select(r => r.Cells[0].Value));
        }

        [Fact]
        public void Access_database_file_answers_the_connection_test_and_keeps_the_project_list()
        {
            Ui.Run(AccessDatabase);
        }

        private static void AccessDatabase()
        {
            // Each call gets a unique temp path. The .mdb extension is only a name, since sqlite3
            // builds the file.
            string database = Path.Combine(Path.GetTempPath(), "flex-" + Guid.NewGuid().ToString("N") + ".mdb");
            // sed rewrites the SQL Server identity-column syntax into SQLite's autoincrement key,
            // and sqlite3 then runs the rewritten script into the new file.
            Run("sh", "-c \"sed 's/INT IDENTITY(1,1) PRIMARY KEY/INTEGER PRIMARY KEY AUTOINCREMENT/' '" + Ui.Folder + "FlexReport.sql' | sqlite3 " + database + "\"");
            Fresh();
            UpdateAppConfig form = Open();
            AddProcess(form, "notepad");
            Get<CheckBox>(form, "rdoAccess").Checked = true;
            // A path that does not exist must produce one message that names it, and the test must
            // not create the file.
            Get<TextBox>(form, "txtmdbPath").Text = database + ".missing";
            ConfigureAndTestConnection(form);
            Assert.Contains(database + ".missing", Assert.Single(Ui.Messages));
            Assert.False(File.Exists(database + ".missing"));

            Get<TextBox>(form, "txtmdbPath").Text = database;
            ConfigureAndTestConnection(form);
            // The Access success message ends with a full stop, unlike the SQL Server one asserted
            // earlier.
            Assert.Equal(new[] { "Database Connection Succeeded." }, Ui.Messages);
            Get<CheckBox>(form, "ckBProjectListOption").Checked = true;
            Type(Get<GridControl>(form, "gridProjectList"), 0, "column1", "Tunnel");
            Press("Return");
            Click(form, "btnConfigure");
            form.Close();

            // The reopened list holds only Tunnel, the one row typed into the freshly built file.
            Assert.Equal(new object[] { "Tunnel" }, Get<GridControl>(Open(), "gridProjectList").DataRows.Select(r => r.Cells[0].Value));
            File.Delete(database);
        }
    }
}
