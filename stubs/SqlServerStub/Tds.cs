/*
 * Frames TDS messages into packets with an 8-byte header over a network stream, and reads and
 * writes the little-endian values and tokens inside them.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStub
{
    /// <summary>
    /// The TDS framing: messages cut into packets of an 8-byte header and a payload.
    /// </summary>
    internal sealed class TdsStream
    {
        private readonly NetworkStream stream;

        public TdsStream(NetworkStream stream)
        {
            this.stream = stream;
        }

        /// <summary>
        /// One whole message (all its packets); null when the client has gone.
        /// </summary>
        public byte[] Read(out byte type)
        {
            type = 0;
            var message = new MemoryStream();
            while (true)
            {
                byte[] header = ReadExactly(8);
                if (header == null)
                {
                    return null;
                }
                type = header[0];
                int length = (header[2] << 8) | header[3];
                byte[] payload = ReadExactly(length - 8);
                if (payload == null)
                {
                    return null;
                }
                message.Write(payload, 0, payload.Length);
                if ((header[1] & 1) == 1)
                {
                    return message.ToArray();
                }
            }
        }

        public void Write(byte type, byte[] payload)
        {
            // Packets are cut at a fixed 4096 bytes, whatever packet size the login negotiated,
            // and the SPID and window bytes of the header stay zero; SQL Server uses the
            // negotiated size and fills in the SPID.
            const int size = 4096 - 8;
            int offset = 0;
            byte packetId = 1;
            do
            {
                int length = Math.Min(size, payload.Length - offset);
                bool last = offset + length >= payload.Length;
                var packet = new byte[length + 8];
                packet[0] = type;
                packet[1] = (byte)(last ? 1 : 0);
                packet[2] = (byte)((length + 8) >> 8);
                packet[3] = (byte)(length + 8);
                packet[6] = packetId++;
                Buffer.BlockCopy(payload, offset, packet, 8, length);
                stream.Write(packet, 0, packet.Length);
                offset += length;
            }
            while (offset < payload.Length);
        }

        private byte[] ReadExactly(int count)
        {
            var buffer = new byte[count];
            int read = 0;
            while (read < count)
            {
                int n = stream.Read(buffer, read, count - read);
                if (n == 0)
                {
                    return null;
                }
                read += n;
            }
            return buffer;
        }
    }

    /// <summary>
    /// Reads the values of a request (little-endian, UTF-16 text).
    /// </summary>
    internal sealed class TdsReader
    {
        private readonly byte[] data;
        public int Position;

        public TdsReader(byte[] data, int position = 0)
        {
            this.data = data;
            Position = position;
        }

        public bool AtEnd => Position >= data.Length;
        public byte Byte() => data[Position++];
        public ushort UShort() { ushort v = BitConverter.ToUInt16(data, Position); Position += 2; return v; }
        public int Int() { int v = BitConverter.ToInt32(data, Position); Position += 4; return v; }
        public long Long() { long v = BitConverter.ToInt64(data, Position); Position += 8; return v; }
        public byte[] Bytes(int count) { var v = new byte[count]; Buffer.BlockCopy(data, Position, v, 0, count); Position += count; return v; }
        public string Text(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));
        public string BVarChar() => Text(Byte());
        public void SkipAllHeaders() { int total = BitConverter.ToInt32(data, Position); Position += total; }
    }

    /// <summary>
    /// Builds a response of tokens.
    /// </summary>
    internal sealed class TdsWriter
    {
        private readonly MemoryStream buffer = new MemoryStream();
        private readonly BinaryWriter writer;

        public TdsWriter()
        {
            writer = new BinaryWriter(buffer);
        }

        public byte[] ToArray() => buffer.ToArray();
        public void Byte(byte v) => writer.Write(v);
        public void UShort(int v) => writer.Write((ushort)v);
        public void Int(int v) => writer.Write(v);
        public void Long(long v) => writer.Write(v);
        public void Bytes(byte[] v) => writer.Write(v);
        public void BVarChar(string v) { Byte((byte)v.Length); Bytes(Encoding.Unicode.GetBytes(v)); }
        public void USVarChar(string v) { UShort(v.Length); Bytes(Encoding.Unicode.GetBytes(v)); }

        /// <summary>
        /// A token whose body is prefixed by its ushort length.
        /// </summary>
        public void Token(byte token, Action<TdsWriter> body)
        {
            var inner = new TdsWriter();
            body(inner);
            byte[] bytes = inner.ToArray();
            Byte(token);
            UShort(bytes.Length);
            Bytes(bytes);
        }

        /// <summary>
        /// The end of a statement; command 0xC1 marks a SELECT, whose count is not a change count.
        /// </summary>
        public void Done(byte token, int status, long rows, int command = 0)
        {
            Byte(token);
            UShort(status);
            UShort(command);
            Long(rows);
        }

        public void Error(int number, string message)
        {
            Token(0xAA, t =>
            {
                t.Int(number);
                t.Byte(1);
                t.Byte(16);
                t.USVarChar(message);
                t.BVarChar("SqlServerStub");
                t.BVarChar("");
                t.Int(1);
            });
        }
    }
}
