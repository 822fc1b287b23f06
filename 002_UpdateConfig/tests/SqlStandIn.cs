/*
 * Starts one SqlServerStandIn process per test process, loaded with the FlexReport.sql script and
 * given a data folder named by process id. It gives tests its login, a connection string, a port
 * wait and a query helper that takes one parameter. The process is kept in a static field, so it
 * runs until Stop, which Ui.EndStandIns calls inside the test domain.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net.Sockets;
using System.Threading;

namespace UpdateConfig.Tests
{
    /// <summary>The SQL Server stand-in from stubs/, started once with the FlexReport schema that the configurator ships.</summary>
    public static class SqlStandIn
    {
        public const string User = "sa";
        public const string Password = "Secret-1";
        private static Process server;

        public static string ConnectionString(string catalog)
        {
            return "server=localhost;Initial Catalog=" + catalog + ";User ID=" + User + ";Password=" + Password + ";";
        }

        public static void Start()
        {
            // If the server is already running, later Start calls return at once.
            if (server != null)
                return;
            // The data folder includes the process id, so separate test runs do not share data.
            string data = Path.Combine(Path.GetTempPath(), "sql-stand-in-" + Process.GetCurrentProcess().Id);
            server = Process.Start(new ProcessStartInfo(Ui.Folder + "SqlServerStandIn.exe",
                "--user " + User + " --password " + Password + " --data \"" + data + "\" \"" + Ui.Folder + "FlexReport.sql\"") { UseShellExecute = false, RedirectStandardOutput = true });
            // Waits for port 1433 so no test connects before the server is listening.
            if (!WaitForPort(1433))
                throw new TimeoutException("The SQL Server stand-in did not start.");
        }

        /// <summary>Ends the stand-in that Start started.</summary>
        public static void Stop()
        {
            if (server == null)
                return;
            server.Kill();
            server.WaitForExit();
            server = null;
        }

        /// <summary>Waits up to ten seconds for a listener on a port of this machine.</summary>
        public static bool WaitForPort(int port)
        {
            // 100 attempts, 100 ms apart, make up the ten seconds. A refused connection throws
            // SocketException and leads to the next wait.
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    // A connection that opens is closed at once, since only its success matters.
                    using (new TcpClient("localhost", port))
                        return true;
                }
                catch (SocketException)
                {
                    Thread.Sleep(100);
                }
            }
            return false;
        }

        public static int Execute(string sql, string project)
        {
            using (SqlConnection connection = new SqlConnection(ConnectionString("FlexReport")))
            {
                connection.Open();
                SqlCommand command = new SqlCommand(sql, connection);
                command.Parameters.AddWithValue("@Project", project);
                // ExecuteScalar returns the first column of the first row, so a COUNT query yields
                // its count. An INSERT yields null, which Convert.ToInt32 turns into 0.
                return Convert.ToInt32(command.ExecuteScalar());
            }
        }
    }
}
