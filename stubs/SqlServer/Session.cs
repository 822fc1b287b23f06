// Stand-in for SQL Server: one client connection, read and answered in TDS 7.4 messages.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    internal class Session
    {
        private const byte PreLogin = 0x12, Login7 = 0x10, SqlBatch = 0x01, Rpc = 0x03, Attention = 0x06;
        private const ushort ProcExecuteSql = 10;

        private readonly TcpClient client;
        private readonly NetworkStream stream;
        private SqliteConnection db;
        private string database;

        public Session(TcpClient client)
        {
            this.client = client;
            stream = client.GetStream();
        }

        public void Run()
        {
            try
            {
                byte type;
                byte[] message;
                while (ReadMessage(out type, out message))
                {
                    if (type == PreLogin)
                        AnswerPreLogin();
                    else if (type == Login7)
                    {
                        if (!Login(message))
                            break;
                    }
                    else if (db == null)
                        break;
                    else if (type == SqlBatch)
                        Execute(Encoding.Unicode.GetString(message, AllHeadersLength(message), message.Length - AllHeadersLength(message)), null, false);
                    else if (type == Rpc)
                        CallProcedure(message);
                    else if (type == Attention)
                        new Tokens().Done(0x0020, 0).Send(stream);
                }
            }
            catch (IOException)
            {
            }
            finally
            {
                if (db != null)
                    db.Dispose();
                client.Close();
            }
        }

        /// <summary>Reads the packets of one message, up to the one marked as its end.</summary>
        private bool ReadMessage(out byte type, out byte[] message)
        {
            MemoryStream data = new MemoryStream();
            type = 0;
            message = null;
            while (true)
            {
                byte[] header = ReadExactly(8);
                if (header == null)
                    return false;
                type = header[0];
                int length = (header[2] << 8) | header[3];
                byte[] payload = ReadExactly(length - 8);
                if (payload == null)
                    return false;
                data.Write(payload, 0, payload.Length);
                if ((header[1] & 0x01) != 0)
                {
                    message = data.ToArray();
                    return true;
                }
            }
        }

        private byte[] ReadExactly(int count)
        {
            byte[] buffer = new byte[count];
            int read = 0;
            while (read < count)
            {
                int n = stream.Read(buffer, read, count - read);
                if (n == 0)
                    return null;
                read += n;
            }
            return buffer;
        }

        private static int AllHeadersLength(byte[] message)
        {
            return BitConverter.ToInt32(message, 0);
        }

        /// <summary>Version, encryption not supported, default instance, no MARS.</summary>
        private void AnswerPreLogin()
        {
            byte[][] options = { new byte[] { 11, 0, 0, 0, 0, 0 }, new byte[] { 0x02 }, new byte[] { 0x00 }, new byte[] { 0x00 } };
            byte[] tokens = { 0x00, 0x01, 0x02, 0x04 };
            MemoryStream answer = new MemoryStream();
            int offset = tokens.Length * 5 + 1;
            for (int i = 0; i < tokens.Length; i++)
            {
                answer.WriteByte(tokens[i]);
                answer.WriteByte((byte)(offset >> 8));
                answer.WriteByte((byte)offset);
                answer.WriteByte(0);
                answer.WriteByte((byte)options[i].Length);
                offset += options[i].Length;
            }
            answer.WriteByte(0xFF);
            foreach (byte[] option in options)
                answer.Write(option, 0, option.Length);
            Tokens.SendPackets(stream, answer.ToArray());
        }

        private static string LoginField(byte[] login, int at)
        {
            int offset = BitConverter.ToUInt16(login, at);
            int length = BitConverter.ToUInt16(login, at + 2);
            return Encoding.Unicode.GetString(login, offset, length * 2);
        }

        private bool Login(byte[] login)
        {
            string user = LoginField(login, 40);
            int passwordOffset = BitConverter.ToUInt16(login, 44);
            byte[] password = new byte[BitConverter.ToUInt16(login, 46) * 2];
            for (int i = 0; i < password.Length; i++)
            {
                int b = login[passwordOffset + i] ^ 0xA5;
                password[i] = (byte)(((b & 0x0F) << 4) | ((b & 0xF0) >> 4));
            }
            string catalog = LoginField(login, 68);
            if (catalog.Length == 0)
                catalog = "master";
            bool integrated = (login[25] & 0x80) != 0;
            // Windows authentication is always refused here, unlike SQL Server, which can accept
            // integrated logins. Only the one user and password given at start are let in.
            if (integrated || user != Program.User || Encoding.Unicode.GetString(password) != Program.Password)
            {
                string message = integrated ? "Login failed. Windows authentication is not supported by this server."
                    : "Login failed for user '" + user + "'.";
                new Tokens().Error(18456, 1, 14, message).Done(0x0002, 0).Send(stream);
                return false;
            }
            if (!Program.CatalogExists(catalog))
            {
                new Tokens().Error(4060, 1, 11, "Cannot open database \"" + catalog + "\" requested by the login. The login failed.")
                    .Done(0x0002, 0).Send(stream);
                return false;
            }
            database = Program.Catalogs().First(c => string.Equals(c.Key, catalog, StringComparison.OrdinalIgnoreCase)).Key;
            db = Program.Open(database);
            new Tokens().EnvChange(1, database, "master").CollationChange().EnvChange(4, "4096", "4096")
                .LoginAck().Done(0, 0).Send(stream);
            return true;
        }

        /// <summary>sp_executesql: the statement, its parameter declarations, then the parameters' values.</summary>
        private void CallProcedure(byte[] message)
        {
            Reader reader = new Reader(message, AllHeadersLength(message));
            ushort nameLength = reader.UShort();
            ushort procedure = nameLength == 0xFFFF ? reader.UShort() : (ushort)0;
            string name = nameLength == 0xFFFF ? null : reader.Unicode(nameLength);
            reader.UShort();
            // Only sp_executesql is run. Any other procedure gets error 2812, where SQL Server
            // would run a stored procedure of that name if one exists.
            if (procedure != ProcExecuteSql && !string.Equals(name, "sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                new Tokens().Error(2812, 62, 16, "Could not find stored procedure '" + (name ?? "#" + procedure) + "'.")
                    .Done(0x0002, 0).Send(stream);
                return;
            }
            string statement = null;
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            for (int index = 0; !reader.AtEnd; index++)
            {
                string parameterName = reader.Unicode(reader.Byte());
                reader.Byte();
                object value = reader.Value();
                // The second value, the parameter declarations, is read and dropped. Values are
                // bound by the names they are sent with, without the conversion to the declared
                // types that SQL Server does, and no OUTPUT values are sent back.
                if (index == 0)
                    statement = (string)value;
                else if (index > 1)
                    parameters[parameterName] = value;
            }
            Execute(statement, parameters, true);
        }

        private void Execute(string sql, Dictionary<string, object> parameters, bool inProcedure)
        {
            Tokens tokens = new Tokens();
            byte doneToken = inProcedure ? (byte)0xFF : (byte)0xFD;
            try
            {
                // Here sysdatabases is a temporary table holding only name and dbid, refilled
                // before any statement that mentions it, unlike SQL Server's view with many more
                // columns.
                if (sql.IndexOf("sysdatabases", StringComparison.OrdinalIgnoreCase) >= 0)
                    FillSysDatabases();
                using (SqliteCommand command = new SqliteCommand(Program.Translate(sql), db))
                {
                    if (parameters != null)
                    {
                        foreach (KeyValuePair<string, object> parameter in parameters)
                            command.Parameters.AddWithValue(parameter.Key, parameter.Value ?? DBNull.Value);
                    }
                    using (SqliteDataReader reader = command.ExecuteReader())
                    {
                        bool results = false;
                        do
                        {
                            if (reader.FieldCount == 0)
                                continue;
                            results = true;
                            List<object[]> rows = new List<object[]>();
                            while (reader.Read())
                            {
                                object[] row = new object[reader.FieldCount];
                                reader.GetValues(row);
                                rows.Add(row);
                            }
                            string[] names = Enumerable.Range(0, reader.FieldCount).Select(reader.GetName).ToArray();
                            tokens.Results(names, rows).Done(0x0010 | 0x0001, rows.Count, doneToken);
                        }
                        while (reader.NextResult());
                        int affected = results ? 0 : Math.Max(reader.RecordsAffected, 0);
                        tokens.Done(results ? 0 : 0x0010, affected, doneToken);
                    }
                }
            }
            catch (SqliteException e)
            {
                // Every SQLite failure comes back as error 50000 with SQLite's own message, where
                // SQL Server reports each error under its own number and text.
                tokens.Error(50000, 1, 16, e.Message.Replace("\r", " ").Replace("\n", " ")).Done(0x0002, 0, doneToken);
            }
            if (inProcedure)
                tokens.ReturnStatus(0).Done(0, 0, 0xFE);
            tokens.Send(stream);
        }

        private void FillSysDatabases()
        {
            StringBuilder sql = new StringBuilder("CREATE TEMP TABLE IF NOT EXISTS sysdatabases (name TEXT, dbid INTEGER); DELETE FROM temp.sysdatabases;");
            using (SqliteCommand command = new SqliteCommand(db))
            {
                foreach (KeyValuePair<string, int> catalog in Program.Catalogs())
                {
                    sql.Append(" INSERT INTO temp.sysdatabases VALUES (@n" + catalog.Value + ", " + catalog.Value + ");");
                    command.Parameters.AddWithValue("@n" + catalog.Value, catalog.Key);
                }
                command.CommandText = sql.ToString();
                command.ExecuteNonQuery();
            }
        }

        /// <summary>Reads the values of an RPC call: TDS type info followed by the value.</summary>
        private class Reader
        {
            private readonly byte[] data;
            private int at;

            public Reader(byte[] data, int at)
            {
                this.data = data;
                this.at = at;
            }

            public bool AtEnd { get { return at >= data.Length; } }

            public byte Byte() { return data[at++]; }
            public ushort UShort() { at += 2; return BitConverter.ToUInt16(data, at - 2); }
            public uint UInt() { at += 4; return BitConverter.ToUInt32(data, at - 4); }

            public string Unicode(int characters)
            {
                at += characters * 2;
                return Encoding.Unicode.GetString(data, at - characters * 2, characters * 2);
            }

            private byte[] Bytes(int count)
            {
                byte[] bytes = new byte[count];
                Array.Copy(data, at, bytes, 0, count);
                at += count;
                return bytes;
            }

            public object Value()
            {
                byte type = Byte();
                switch (type)
                {
                    case 0xE7: // NVARCHAR
                    case 0xEF: // NCHAR
                    case 0xA7: // VARCHAR
                    case 0xAF: // CHAR
                        {
                            ushort maxLength = UShort();
                            at += 5;
                            byte[] bytes = maxLength == 0xFFFF ? PartlyLengthPrefixed() : ShortPrefixed();
                            if (bytes == null)
                                return null;
                            // The collation bytes skipped above are ignored, so VARCHAR and CHAR
                            // values are always read as UTF-8, unlike SQL Server, which reads them
                            // in the code page of their collation.
                            return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(bytes) : Encoding.UTF8.GetString(bytes);
                        }
                    case 0x63: // NTEXT
                        {
                            UInt();
                            at += 5;
                            uint length = UInt();
                            return length == 0xFFFFFFFF ? null : Encoding.Unicode.GetString(Bytes((int)length));
                        }
                    case 0x26: // INTN
                        {
                            Byte();
                            byte length = Byte();
                            switch (length)
                            {
                                case 0: return null;
                                case 1: return (long)Byte();
                                case 2: return (long)BitConverter.ToInt16(Bytes(2), 0);
                                case 4: return (long)BitConverter.ToInt32(Bytes(4), 0);
                                default: return BitConverter.ToInt64(Bytes(8), 0);
                            }
                        }
                    case 0x68: // BITN
                        {
                            Byte();
                            return Byte() == 0 ? null : (object)(Byte() != 0);
                        }
                    case 0x6D: // FLTN
                        {
                            Byte();
                            byte length = Byte();
                            if (length == 0)
                                return null;
                            return length == 4 ? BitConverter.ToSingle(Bytes(4), 0) : BitConverter.ToDouble(Bytes(8), 0);
                        }
                    default:
                        // Only the types above are read. Any other, such as a date or a decimal,
                        // throws an IOException, which Run catches and then closes the connection
                        // without an error token, where SQL Server accepts those types.
                        throw new IOException("The parameter type 0x" + type.ToString("X2") + " is not supported here.");
                }
            }

            private byte[] ShortPrefixed()
            {
                ushort length = UShort();
                return length == 0xFFFF ? null : Bytes(length);
            }

            private byte[] PartlyLengthPrefixed()
            {
                ulong total = BitConverter.ToUInt64(Bytes(8), 0);
                if (total == ulong.MaxValue)
                    return null;
                MemoryStream value = new MemoryStream();
                for (uint chunk = UInt(); chunk != 0; chunk = UInt())
                    value.Write(Bytes((int)chunk), 0, (int)chunk);
                return value.ToArray();
            }
        }
    }
}
