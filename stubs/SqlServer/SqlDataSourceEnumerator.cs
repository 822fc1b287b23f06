// Stand-in for System.Data.Sql.SqlDataSourceEnumerator, which Mono does not implement (it throws
// NotImplementedException). Compiled into the configurator in place of the framework's class, it asks
// the SQL Server Browser of every server on the local network (UDP broadcast to port 1434, SSRP) and
// lists the instances that answer within a second.
using System.Data;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace System.Data.Sql
{
    public sealed class SqlDataSourceEnumerator
    {
        private static readonly SqlDataSourceEnumerator instance = new SqlDataSourceEnumerator();

        public static SqlDataSourceEnumerator Instance { get { return instance; } }

        public DataTable GetDataSources()
        {
            DataTable sources = new DataTable("SqlDataSources");
            foreach (string column in new[] { "ServerName", "InstanceName", "IsClustered", "Version" })
                sources.Columns.Add(column, typeof(string));
            using (UdpClient udp = new UdpClient { EnableBroadcast = true })
            {
                udp.Client.ReceiveTimeout = 1000;
                udp.Send(new byte[] { 0x02 }, 1, new IPEndPoint(IPAddress.Broadcast, 1434));
                try
                {
                    while (true)
                    {
                        IPEndPoint from = new IPEndPoint(IPAddress.Any, 0);
                        byte[] answer = udp.Receive(ref from);
                        if (answer.Length < 3 || answer[0] != 0x05)
                            continue;
                        foreach (string server in Encoding.ASCII.GetString(answer, 3, answer.Length - 3).Split(new[] { ";;" }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            string[] parts = server.Split(';');
                            DataRow row = sources.NewRow();
                            for (int i = 0; i + 1 < parts.Length; i += 2)
                            {
                                if (sources.Columns.Contains(parts[i]))
                                    row[parts[i]] = parts[i + 1];
                            }
                            if ((string)row["InstanceName"] == "MSSQLSERVER")
                                row["InstanceName"] = string.Empty;
                            sources.Rows.Add(row);
                        }
                    }
                }
                catch (SocketException)
                {
                }
            }
            return sources;
        }
    }
}
