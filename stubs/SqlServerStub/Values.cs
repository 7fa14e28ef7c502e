/*
 * Converts TDS-encoded request parameters into the values SQLite binds, and result columns and
 * rows back into TDS metadata and row bytes. A column's wire type comes from its declared SQL type
 * or, failing that, from its first value.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Numerics;
using System.Text;

namespace SqlServerStub
{
    internal enum Kind
    {
        SmallInt,
        Int,
        BigInt,
        Bit,
        Float,
        Decimal,
        DateTime,
        NVarChar
    }

    /// <summary>
    /// A result column: its name, its TDS type and, for decimals, its scale.
    /// </summary>
    internal sealed class Column
    {
        public string Name;
        public Kind Kind;
        public int Scale;
    }

    /// <summary>
    /// TDS encodings of parameter values (in) and of result columns and rows (out).
    /// </summary>
    internal static class Values
    {
        private static readonly DateTime Epoch = new DateTime(1900, 1, 1);
        private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        public static object ReadParameter(TdsReader r)
        {
            byte type = r.Byte();
            switch (type)
            {
                case 0xE7:
                case 0xEF:
                case 0xA7:
                case 0xAF:
                {
                    int max = r.UShort();
                    r.Bytes(5);
                    bool unicode = type == 0xE7 || type == 0xEF;
                    byte[] bytes = max == 0xFFFF ? ReadPlp(r) : ReadShortBytes(r);
                    return bytes == null ? (object)DBNull.Value : (unicode ? Encoding.Unicode.GetString(bytes) : Encoding.Latin1.GetString(bytes));
                }
                case 0xA5:
                case 0xAD:
                {
                    int max = r.UShort();
                    byte[] bytes = max == 0xFFFF ? ReadPlp(r) : ReadShortBytes(r);
                    // Binary parameters arrive as base64 text, not as the bytes SQL Server would
                    // store.
                    return bytes == null ? (object)DBNull.Value : Convert.ToBase64String(bytes);
                }
                case 0x6A:
                case 0x6C:
                {
                    r.Byte();
                    r.Byte();
                    int scale = r.Byte();
                    int length = r.Byte();
                    if (length == 0)
                    {
                        return DBNull.Value;
                    }
                    int sign = r.Byte();
                    var magnitude = new BigInteger(r.Bytes(length - 1), true);
                    decimal value = (decimal)magnitude / (decimal)BigInteger.Pow(10, scale);
                    return sign == 1 ? value : -value;
                }
                case 0x2A:
                {
                    int scale = r.Byte();
                    int length = r.Byte();
                    if (length == 0)
                    {
                        return DBNull.Value;
                    }
                    byte[] bytes = r.Bytes(length);
                    var timeBytes = new byte[8];
                    Buffer.BlockCopy(bytes, 0, timeBytes, 0, length - 3);
                    long time = BitConverter.ToInt64(timeBytes, 0);
                    int days = bytes[length - 3] | (bytes[length - 2] << 8) | (bytes[length - 1] << 16);
                    // datetime2 values become text with whole seconds, dropping the fractional
                    // part that SQL Server keeps.
                    return Text(new DateTime(1, 1, 1).AddDays(days).AddTicks(time * (long)Math.Pow(10, 7 - scale)));
                }
                default:
                {
                    r.Byte();
                    int length = r.Byte();
                    if (length == 0)
                    {
                        return DBNull.Value;
                    }
                    byte[] bytes = r.Bytes(length);
                    switch (type)
                    {
                        case 0x68:
                            return bytes[0] != 0 ? 1L : 0L;
                        case 0x6D:
                            return length == 4 ? BitConverter.ToSingle(bytes, 0) : BitConverter.ToDouble(bytes, 0);
                        case 0x6E:
                            // money: the high 4-byte half first, then the low half; smallmoney: 4 bytes. Both in ten-thousandths.
                            return (length == 4 ? BitConverter.ToInt32(bytes, 0) : ((long)BitConverter.ToInt32(bytes, 0) << 32) | BitConverter.ToUInt32(bytes, 4)) / 10000m;
                        case 0x6F:
                            if (length == 4)
                            {
                                // smalldatetime: days since 1900-01-01 and minutes, 2 bytes each.
                                return Text(Epoch.AddDays(BitConverter.ToUInt16(bytes, 0)).AddMinutes(BitConverter.ToUInt16(bytes, 2)));
                            }
                            int days = BitConverter.ToInt32(bytes, 0);
                            return Text(Epoch.AddDays(days).AddMilliseconds(BitConverter.ToUInt32(bytes, 4) * 10.0 / 3));
                        default:
                            return length == 1 ? bytes[0] : length == 2 ? BitConverter.ToInt16(bytes, 0) : length == 4 ? BitConverter.ToInt32(bytes, 0) : (object)BitConverter.ToInt64(bytes, 0);
                    }
                }
            }
        }

        public static string Text(DateTime value)
        {
            return value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        private static byte[] ReadShortBytes(TdsReader r)
        {
            int length = r.UShort();
            return length == 0xFFFF ? null : r.Bytes(length);
        }

        private static byte[] ReadPlp(TdsReader r)
        {
            long total = r.Long();
            if (total == -1)
            {
                return null;
            }
            var bytes = new List<byte>();
            int chunk;
            while ((chunk = r.Int()) != 0)
            {
                bytes.AddRange(r.Bytes(chunk));
            }
            return bytes.ToArray();
        }

        /// <summary>
        /// The column's type from its declared SQL type, else from its first value.
        /// </summary>
        public static Column Describe(string name, string declared, IEnumerable<object> values)
        {
            var column = new Column { Name = name, Kind = Kind.NVarChar };
            string d = (declared ?? string.Empty).ToLowerInvariant();
            if (d.Length == 0)
            {
                foreach (object value in values)
                {
                    if (value is long) { column.Kind = Kind.BigInt; break; }
                    if (value is double) { column.Kind = Kind.Float; break; }
                    if (value != null && value != DBNull.Value) { break; }
                }
            }
            else if (d == "bit") column.Kind = Kind.Bit;
            else if (d == "smallint" || d == "tinyint") column.Kind = Kind.SmallInt;
            else if (d == "bigint" || d == "integer") column.Kind = Kind.BigInt;
            else if (d.Contains("int")) column.Kind = Kind.Int;
            else if (d.StartsWith("decimal") || d.StartsWith("numeric") || d.Contains("money"))
            {
                column.Kind = Kind.Decimal;
                int comma = d.IndexOf(',');
                column.Scale = comma > 0 ? int.Parse(d.Substring(comma + 1).TrimEnd(')', ' ')) : 4;
            }
            else if (d.Contains("float") || d.Contains("real") || d.Contains("double")) column.Kind = Kind.Float;
            else if (d.Contains("date") || d.Contains("time")) column.Kind = Kind.DateTime;
            return column;
        }

        public static void WriteMetadata(TdsWriter w, IList<Column> columns)
        {
            w.Byte(0x81);
            w.UShort(columns.Count);
            foreach (Column column in columns)
            {
                w.Int(0);
                w.UShort(0x0009);
                switch (column.Kind)
                {
                    case Kind.SmallInt: w.Byte(0x26); w.Byte(2); break;
                    case Kind.Int: w.Byte(0x26); w.Byte(4); break;
                    case Kind.BigInt: w.Byte(0x26); w.Byte(8); break;
                    case Kind.Bit: w.Byte(0x68); w.Byte(1); break;
                    case Kind.Float: w.Byte(0x6D); w.Byte(8); break;
                    // Every decimal column reports precision 38 whatever its declared precision,
                    // where SQL Server reports the declared one.
                    case Kind.Decimal: w.Byte(0x6A); w.Byte(17); w.Byte(38); w.Byte((byte)column.Scale); break;
                    // All date and time columns go out as 8-byte datetime, so a date, time or
                    // datetime2 column loses its own type and any precision finer than datetime's
                    // 1/300 second.
                    case Kind.DateTime: w.Byte(0x6F); w.Byte(8); break;
                    // Text columns always declare nvarchar(4000) (8000 bytes) with one fixed
                    // collation, whatever the column's declared length or collation.
                    default: w.Byte(0xE7); w.UShort(8000); w.Bytes(Collation); break;
                }
                w.BVarChar(column.Name);
            }
        }

        public static void WriteValue(TdsWriter w, Column column, object value)
        {
            bool isNull = value == null || value == DBNull.Value;
            switch (column.Kind)
            {
                case Kind.SmallInt:
                case Kind.Int:
                case Kind.BigInt:
                    if (isNull) { w.Byte(0); return; }
                    long number = Convert.ToInt64(value, CultureInfo.InvariantCulture);
                    if (column.Kind == Kind.SmallInt) { w.Byte(2); w.Bytes(BitConverter.GetBytes((short)number)); }
                    else if (column.Kind == Kind.Int) { w.Byte(4); w.Int((int)number); }
                    else { w.Byte(8); w.Long(number); }
                    return;
                case Kind.Bit:
                    if (isNull) { w.Byte(0); return; }
                    w.Byte(1);
                    w.Byte((byte)(Convert.ToInt64(value, CultureInfo.InvariantCulture) != 0 ? 1 : 0));
                    return;
                case Kind.Float:
                    if (isNull) { w.Byte(0); return; }
                    w.Byte(8);
                    w.Bytes(BitConverter.GetBytes(Convert.ToDouble(value, CultureInfo.InvariantCulture)));
                    return;
                case Kind.Decimal:
                    if (isNull) { w.Byte(0); return; }
                    decimal d = Math.Round(Convert.ToDecimal(value, CultureInfo.InvariantCulture), column.Scale);
                    var magnitude = new BigInteger(Math.Abs(d) * (decimal)Math.Pow(10, column.Scale));
                    var bytes = new byte[16];
                    magnitude.TryWriteBytes(bytes, out _, true);
                    w.Byte(17);
                    w.Byte((byte)(d < 0 ? 0 : 1));
                    w.Bytes(bytes);
                    return;
                case Kind.DateTime:
                    if (isNull) { w.Byte(0); return; }
                    DateTime date = value is DateTime dt ? dt : DateTime.Parse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
                    w.Byte(8);
                    w.Int((int)(date.Date - Epoch).TotalDays);
                    w.Int((int)Math.Round(date.TimeOfDay.TotalMilliseconds * 3 / 10));
                    return;
                default:
                    if (isNull) { w.UShort(0xFFFF); return; }
                    string text = value is double f ? f.ToString(CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
                    byte[] chars = Encoding.Unicode.GetBytes(text);
                    w.UShort(chars.Length);
                    w.Bytes(chars);
                    return;
            }
        }
    }
}
