using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStub
{
    /// <summary>
    /// One client connection: the pre-login and login handshake, then batches and RPC calls.
    /// </summary>
    internal sealed class Session
    {
        private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        private readonly TcpClient client;
        private Sql sql;

        public Session(TcpClient client)
        {
            this.client = client;
        }

        public void Run()
        {
            try
            {
                using (client)
                {
                    var tds = new TdsStream(client.GetStream());
                    while (true)
                    {
                        byte type;
                        byte[] message = tds.Read(out type);
                        if (message == null)
                        {
                            return;
                        }
                        switch (type)
                        {
                            case 0x12:
                                tds.Write(0x04, PreLogin());
                                break;
                            case 0x10:
                                tds.Write(0x04, Login(message));
                                break;
                            case 0x01:
                                tds.Write(0x04, Batch(message));
                                break;
                            case 0x03:
                                tds.Write(0x04, Rpc(message));
                                break;
                            default:
                                var done = new TdsWriter();
                                done.Done(0xFD, type == 0x06 ? 0x20 : 0, 0);
                                tds.Write(0x04, done.ToArray());
                                break;
                        }
                    }
                }
            }
            catch (IOException)
            {
            }
            finally
            {
                sql?.Dispose();
            }
        }

        /// <summary>
        /// Version 11.0, and no encryption.
        /// </summary>
        private static byte[] PreLogin()
        {
            var w = new TdsWriter();
            byte[][] options = { new byte[] { 11, 0, 0, 0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
            int offset = options.Length * 5 + 1;
            for (int i = 0; i < options.Length; i++)
            {
                w.Byte((byte)i);
                w.Byte((byte)(offset >> 8));
                w.Byte((byte)offset);
                w.Byte(0);
                w.Byte((byte)options[i].Length);
                offset += options[i].Length;
            }
            w.Byte(0xFF);
            foreach (byte[] option in options)
            {
                w.Bytes(option);
            }
            return w.ToArray();
        }

        /// <summary>
        /// Any user name and password are accepted here, since only the database name is read; SQL
        /// Server checks the credentials and refuses a bad login.
        /// </summary>
        private byte[] Login(byte[] message)
        {
            var r = new TdsReader(message, 68);
            int at = r.UShort();
            int length = r.UShort();
            // With no database named this stub uses master, where SQL Server uses the login's
            // default database.
            string database = length == 0 ? "master" : Encoding.Unicode.GetString(message, at, length * 2);
            sql = new Sql(database);

            var w = new TdsWriter();
            w.Token(0xE3, t => { t.Byte(1); t.BVarChar(database); t.BVarChar("master"); });
            w.Token(0xE3, t => { t.Byte(7); t.Byte((byte)Collation.Length); t.Bytes(Collation); t.Byte(0); });
            w.Token(0xAD, t =>
            {
                t.Byte(1);
                t.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 });
                t.BVarChar("SqlServerStub");
                t.Bytes(new byte[] { 11, 0, 0, 0 });
            });
            w.Token(0xE3, t => { t.Byte(4); t.BVarChar("4096"); t.BVarChar("4096"); });
            w.Done(0xFD, 0, 0);
            return w.ToArray();
        }

        private byte[] Batch(byte[] message)
        {
            var r = new TdsReader(message);
            r.SkipAllHeaders();
            string text = Encoding.Unicode.GetString(message, r.Position, message.Length - r.Position);
            var w = new TdsWriter();
            sql.Execute(text, new Dictionary<string, object>(), w, false);
            return w.ToArray();
        }

        private byte[] Rpc(byte[] message)
        {
            var r = new TdsReader(message);
            r.SkipAllHeaders();
            int nameLength = r.UShort();
            // Of the numbered system procedures only sp_executesql (id 10) is recognised, while
            // SQL Server also runs others such as sp_prepexec.
            string name = nameLength == 0xFFFF ? (r.UShort() == 10 ? "sp_executesql" : "?") : r.Text(nameLength);
            r.UShort();
            var parameters = new List<KeyValuePair<string, object>>();
            while (!r.AtEnd)
            {
                string parameterName = r.BVarChar();
                r.Byte();
                parameters.Add(new KeyValuePair<string, object>(parameterName, Values.ReadParameter(r)));
            }

            var w = new TdsWriter();
            if (name == "sp_executesql")
            {
                var bound = new Dictionary<string, object>();
                for (int i = 2; i < parameters.Count; i++)
                {
                    bound[parameters[i].Key] = parameters[i].Value;
                }
                sql.Execute((string)parameters[0].Value, bound, w, true);
            }
            else
            {
                sql.Call(name, parameters, w);
            }
            // The return status is always 0 and output parameters are never sent back, whereas SQL
            // Server returns the procedure's own values.
            w.Byte(0x79);
            w.Int(0);
            w.Done(0xFE, 0, 0);
            return w.ToArray();
        }
    }
}
