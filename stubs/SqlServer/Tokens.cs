// Stand-in for SQL Server: the TDS tokens of an answer, sent as packets of at most 4096 bytes.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Builds a TDS answer's tokens in a memory stream through chained calls. Integers are written
    /// little-endian and text as UTF-16. A sized token is first built in a separate instance, so
    /// that its two-byte length can be written ahead of its body. Results picks each column's type
    /// from the values in that column before it writes the column descriptions and the rows. Send
    /// cuts the finished bytes into packets.
    /// </summary>
    internal class Tokens
    {
        private const int PacketSize = 4096;
        private const int MaxShortText = 4000;

        /// <summary>SQL_Latin1_General_CP1_CI_AS.</summary>
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        private readonly MemoryStream data = new MemoryStream();

        private void Byte(int value) { data.WriteByte((byte)value); }
        private void UShort(int value) { Byte(value); Byte(value >> 8); }
        private void Int(int value) { UShort(value); UShort(value >> 16); }
        private void Long(long value) { Int((int)value); Int((int)(value >> 32)); }
        private void Raw(byte[] bytes) { data.Write(bytes, 0, bytes.Length); }

        private void ByteText(string text)
        {
            Byte(text.Length);
            Raw(Encoding.Unicode.GetBytes(text));
        }

        private static byte[] Token(Action<Tokens> write)
        {
            Tokens body = new Tokens();
            write(body);
            return body.data.ToArray();
        }

        /// <summary>A token with a two-byte length before its body.</summary>
        private Tokens Sized(int token, Action<Tokens> write)
        {
            byte[] body = Token(write);
            Byte(token);
            UShort(body.Length);
            Raw(body);
            return this;
        }

        public Tokens EnvChange(int type, string newValue, string oldValue)
        {
            return Sized(0xE3, t => { t.Byte(type); t.ByteText(newValue); t.ByteText(oldValue); });
        }

        public Tokens CollationChange()
        {
            return Sized(0xE3, t => { t.Byte(7); t.Byte(Collation.Length); t.Raw(Collation); t.Byte(0); });
        }

        public Tokens LoginAck()
        {
            return Sized(0xAD, t =>
            {
                t.Byte(1);
                t.Raw(new byte[] { 0x74, 0x00, 0x00, 0x04 });
                t.ByteText("Microsoft SQL Server");
                t.Raw(new byte[] { 11, 0, 0, 0 });
            });
        }

        public Tokens Error(int number, int state, int severity, string message)
        {
            return Sized(0xAA, t =>
            {
                t.Int(number);
                t.Byte(state);
                t.Byte(severity);
                t.UShort(message.Length);
                t.Raw(Encoding.Unicode.GetBytes(message));
                t.ByteText(Environment.MachineName);
                t.ByteText(string.Empty);
                t.Int(1);
            });
        }

        public Tokens ReturnStatus(int value)
        {
            Byte(0x79);
            Int(value);
            return this;
        }

        public Tokens Done(int status, long rowCount, byte token = 0xFD)
        {
            Byte(token);
            UShort(status);
            UShort(0);
            Long(rowCount);
            return this;
        }

        /// <summary>
        /// Column descriptions and rows: whole numbers as bigint, other numbers as float, the rest as
        /// nvarchar (nvarchar(max) where a value is longer than 4000 characters).
        /// </summary>
        public Tokens Results(string[] names, List<object[]> rows)
        {
            char[] kinds = new char[names.Length];
            for (int i = 0; i < names.Length; i++)
            {
                List<object> values = rows.Select(r => r[i]).Where(v => v != null && !(v is DBNull)).ToList();
                if (values.Count > 0 && values.All(v => v is long || v is int || v is short || v is byte || v is bool))
                    kinds[i] = 'i';
                else if (values.Count > 0 && values.All(v => v is double || v is float || v is decimal))
                    kinds[i] = 'f';
                else
                    kinds[i] = values.Any(v => Convert.ToString(v).Length > MaxShortText) ? 'm' : 's';
            }
            Byte(0x81);
            UShort(names.Length);
            for (int i = 0; i < names.Length; i++)
            {
                Int(0);
                UShort(0x0001);
                if (kinds[i] == 'i') { Byte(0x26); Byte(8); }
                else if (kinds[i] == 'f') { Byte(0x6D); Byte(8); }
                else { Byte(0xE7); UShort(kinds[i] == 'm' ? 0xFFFF : MaxShortText * 2); Raw(Collation); }
                ByteText(names[i]);
            }
            foreach (object[] row in rows)
            {
                Byte(0xD1);
                for (int i = 0; i < names.Length; i++)
                    Value(kinds[i], row[i] is DBNull ? null : row[i]);
            }
            return this;
        }

        private void Value(char kind, object value)
        {
            if (kind == 'i' || kind == 'f')
            {
                Byte(value == null ? 0 : 8);
                if (value != null && kind == 'i')
                    Long(Convert.ToInt64(value));
                else if (value != null)
                    Raw(BitConverter.GetBytes(Convert.ToDouble(value)));
                return;
            }
            byte[] text = value == null ? null : Encoding.Unicode.GetBytes(Convert.ToString(value));
            if (kind == 's' && text == null)
            {
                UShort(0xFFFF);
            }
            else if (kind == 's')
            {
                UShort(text.Length);
                Raw(text);
            }
            else if (text == null)
            {
                Long(-1);
            }
            else
            {
                Long(text.Length);
                Int(text.Length);
                Raw(text);
                Int(0);
            }
        }

        public void Send(Stream stream)
        {
            SendPackets(stream, data.ToArray());
        }

        /// <summary>Splits a tabular answer into packets, the last one marked as the end of the message.</summary>
        public static void SendPackets(Stream stream, byte[] payload)
        {
            int offset = 0;
            byte packetId = 1;
            do
            {
                int length = Math.Min(PacketSize - 8, payload.Length - offset);
                bool last = offset + length >= payload.Length;
                byte[] packet = new byte[length + 8];
                packet[0] = 0x04;
                packet[1] = (byte)(last ? 0x01 : 0x00);
                packet[2] = (byte)((length + 8) >> 8);
                packet[3] = (byte)(length + 8);
                // Bytes 4, 5 and 7 of each header stay zero, as the new array is zeroed, so no
                // session id is sent there, whereas SQL Server fills bytes 4 and 5 with the
                // connection's session id.
                packet[6] = packetId++;
                Array.Copy(payload, offset, packet, 8, length);
                stream.Write(packet, 0, packet.Length);
                offset += length;
            }
            while (offset < payload.Length);
            stream.Flush();
        }
    }
}
