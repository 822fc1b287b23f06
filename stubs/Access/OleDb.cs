// Stand-in for System.Data.OleDb with the Microsoft Jet provider, which Mono does not implement (its OLE DB
// classes throw NotImplementedException) and no registry serves. Compiled into the configurator in place of
// the framework's classes, it opens the "Access database" that the connection string's Data Source names as
// a SQLite file (Mono.Data.Sqlite, from Debian's mono-complete) and hands the SQL to SQLite, the positional
// ? parameters taking their values in the order they are added.
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public sealed class OleDbConnection
    {
        private readonly string dataSource;

        public OleDbConnection(string connectionString)
        {
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
            object source;
            dataSource = builder.TryGetValue("Data Source", out source) ? (string)source : string.Empty;
        }

        internal SqliteConnection Database { get; private set; }

        public void Open()
        {
            if (!File.Exists(dataSource))
                throw new FileNotFoundException("Could not find file '" + dataSource + "'.", dataSource);
            Database = new SqliteConnection("Data Source=" + dataSource);
            Database.Open();
        }

        public void Close()
        {
            if (Database != null)
                Database.Dispose();
            Database = null;
        }
    }

    public sealed class OleDbParameterCollection
    {
        internal readonly List<object> Values = new List<object>();

        /// <summary>Adds the value of the next ? in the SQL; OLE DB binds by position, not by the name.</summary>
        public void AddWithValue(string parameterName, object value)
        {
            Values.Add(value);
        }
    }

    public sealed class OleDbCommand
    {
        private readonly string commandText;
        private readonly OleDbConnection connection;
        private readonly OleDbParameterCollection parameters = new OleDbParameterCollection();

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            commandText = cmdText;
            this.connection = connection;
        }

        public OleDbParameterCollection Parameters { get { return parameters; } }

        public int ExecuteNonQuery()
        {
            using (SqliteCommand command = ToSqlite())
                return command.ExecuteNonQuery();
        }

        internal SqliteCommand ToSqlite()
        {
            SqliteCommand command = new SqliteCommand(commandText, connection.Database);
            foreach (object value in parameters.Values)
                command.Parameters.Add(new SqliteParameter { Value = value });
            return command;
        }
    }

    public sealed class OleDbDataAdapter
    {
        public OleDbDataAdapter()
        {
        }

        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection)
        {
            SelectCommand = new OleDbCommand(selectCommandText, selectConnection);
        }

        public OleDbCommand SelectCommand { get; private set; }

        public int Fill(DataTable dataTable)
        {
            using (SqliteCommand command = SelectCommand.ToSqlite())
            using (SqliteDataAdapter adapter = new SqliteDataAdapter(command))
                return adapter.Fill(dataTable);
        }
    }
}
