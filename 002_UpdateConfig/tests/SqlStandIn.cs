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
            if (server != null)
                return;
            string data = Path.Combine(Path.GetTempPath(), "sql-stand-in-" + Process.GetCurrentProcess().Id);
            server = Process.Start(new ProcessStartInfo(Ui.Folder + "SqlServerStandIn.exe",
                "--user " + User + " --password " + Password + " --data \"" + data + "\" \"" + Ui.Folder + "FlexReport.sql\"") { UseShellExecute = false, RedirectStandardOutput = true });
            AppDomain.CurrentDomain.DomainUnload += delegate { server.Kill(); };
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (new TcpClient("localhost", 1433))
                        return;
                }
                catch (SocketException)
                {
                    Thread.Sleep(100);
                }
            }
            throw new TimeoutException("The SQL Server stand-in did not start.");
        }

        public static int Execute(string sql, string project)
        {
            using (SqlConnection connection = new SqlConnection(ConnectionString("FlexReport")))
            {
                connection.Open();
                SqlCommand command = new SqlCommand(sql, connection);
                command.Parameters.AddWithValue("@Project", project);
                return Convert.ToInt32(command.ExecuteScalar());
            }
        }
    }
}
