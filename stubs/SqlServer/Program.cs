// Stand-in for SQL Server, which can't be had here. It speaks the part of SQL Server's wire protocol
// (TDS 7.4) that System.Data.SqlClient uses: pre-login without encryption, login with SQL
// authentication checked against the user and password it is started with, SQL batches and
// parameterised calls (sp_executesql). The SQL goes to SQLite, one database file per catalog in its
// data folder; "sysdatabases" lists those catalogs (user databases from dbid 5). It answers the SQL
// Server Browser's UDP query on port 1434 with its name and port.
// Start: SqlServerStandIn.exe --user NAME --password SECRET [--port 1433] [--data FOLDER] [SCHEMA.sql ...]
// Each schema file makes the catalog named after it, when that catalog doesn't exist yet.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    public static class Program
    {
        public static string User;
        public static string Password;
        public static string DataFolder;
        public static int Port = 1433;
        private static readonly string[] SystemCatalogs = { "master", "tempdb", "model", "msdb" };

        public static int Main(string[] args)
        {
            List<string> schemas = new List<string>();
            DataFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data");
            for (int i = 0; i < args.Length; i++)
            {
                switch (args[i])
                {
                    case "--user": User = args[++i]; break;
                    case "--password": Password = args[++i]; break;
                    case "--port": Port = int.Parse(args[++i]); break;
                    case "--data": DataFolder = Path.GetFullPath(args[++i]); break;
                    default: schemas.Add(args[i]); break;
                }
            }
            if (User == null || Password == null)
            {
                Console.Error.WriteLine("Usage: SqlServerStandIn.exe --user NAME --password SECRET [--port 1433] [--data FOLDER] [SCHEMA.sql ...]");
                return 2;
            }
            Directory.CreateDirectory(DataFolder);
            foreach (string schema in schemas)
            {
                string catalog = Path.GetFileNameWithoutExtension(schema);
                if (File.Exists(CatalogPath(catalog)))
                    continue;
                using (SqliteConnection db = Open(catalog))
                using (SqliteCommand command = new SqliteCommand(Translate(File.ReadAllText(schema)), db))
                    command.ExecuteNonQuery();
            }
            new Thread(AnswerBrowserQueries) { IsBackground = true }.Start();
            TcpListener listener = new TcpListener(IPAddress.Any, Port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listens on port " + Port + ", data in " + DataFolder);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => new Session(client).Run()) { IsBackground = true }.Start();
            }
        }

        public static string CatalogPath(string catalog)
        {
            return Path.Combine(DataFolder, catalog + ".db");
        }

        public static SqliteConnection Open(string catalog)
        {
            SqliteConnection db = new SqliteConnection("Data Source=" + CatalogPath(catalog));
            db.Open();
            return db;
        }

        public static bool CatalogExists(string catalog)
        {
            return SystemCatalogs.Contains(catalog, StringComparer.OrdinalIgnoreCase) || File.Exists(CatalogPath(catalog));
        }

        /// <summary>The catalogs with their dbid: the system ones 1 to 4, then the user ones in name order.</summary>
        public static List<KeyValuePair<string, int>> Catalogs()
        {
            List<KeyValuePair<string, int>> catalogs = new List<KeyValuePair<string, int>>();
            for (int i = 0; i < SystemCatalogs.Length; i++)
                catalogs.Add(new KeyValuePair<string, int>(SystemCatalogs[i], i + 1));
            IEnumerable<string> user = Directory.GetFiles(DataFolder, "*.db").Select(Path.GetFileNameWithoutExtension)
                .Where(name => !SystemCatalogs.Contains(name, StringComparer.OrdinalIgnoreCase)).OrderBy(name => name);
            foreach (string name in user)
                catalogs.Add(new KeyValuePair<string, int>(name, catalogs.Count + 1));
            return catalogs;
        }

        /// <summary>The T-SQL that SQLite reads otherwise: an identity key becomes SQLite's auto-increment key.</summary>
        public static string Translate(string sql)
        {
            return Regex.Replace(sql, @"\bINT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s+PRIMARY\s+KEY\b",
                "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase);
        }

        /// <summary>SQL Server Resolution Protocol: any request gets this server's one instance.</summary>
        private static void AnswerBrowserQueries()
        {
            try
            {
                using (UdpClient udp = new UdpClient(1434))
                {
                    while (true)
                    {
                        IPEndPoint from = new IPEndPoint(IPAddress.Any, 0);
                        byte[] request = udp.Receive(ref from);
                        if (request.Length == 0 || request[0] < 2 || request[0] > 4)
                            continue;
                        byte[] text = Encoding.ASCII.GetBytes("ServerName;" + Environment.MachineName
                            + ";InstanceName;MSSQLSERVER;IsClustered;No;Version;11.0.0.0;tcp;" + Port + ";;");
                        byte[] answer = new byte[3 + text.Length];
                        answer[0] = 0x05;
                        answer[1] = (byte)text.Length;
                        answer[2] = (byte)(text.Length >> 8);
                        Array.Copy(text, 0, answer, 3, text.Length);
                        udp.Send(answer, answer.Length, from);
                    }
                }
            }
            catch (SocketException e)
            {
                Console.Error.WriteLine("No browser answers on UDP 1434: " + e.Message);
            }
        }
    }
}
