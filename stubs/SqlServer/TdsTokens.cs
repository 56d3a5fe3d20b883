// Stands in for SQL Server: the tokens of its replies (LOGINACK, ENVCHANGE, COLMETADATA, TABNAME,
// COLINFO, ROW, DONE, ERROR ...), the mapping of MariaDB result columns to SQL Server types, and
// the decoding of the typed parameters of an RPC call.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Numerics;
using System.Text;
using MySqlConnector;

namespace SqlServerStandIn
{
    // An error reported to the client as an ERROR token.
    sealed class SqlError : Exception
    {
        public readonly int Number;
        public readonly byte Class;
        public SqlError(int number, string message, byte cls = 16) : base(message) { Number = number; Class = cls; }
    }

    static class Done
    {
        public const ushort Final = 0x00, More = 0x01, Error = 0x02, InXact = 0x04, Count = 0x10, Attn = 0x20;
        public const byte TokDone = 0xFD, TokDoneProc = 0xFE, TokDoneInProc = 0xFF;
        public const ushort CmdSelect = 0xC1, CmdInsert = 0xC3, CmdDelete = 0xC4, CmdUpdate = 0xC5;
    }

    enum ColKind { Int1, Int2, Int4, Int8, Bit, Decimal, Float4, Float8, DateTime, NVarChar, NVarCharMax, VarBinary, VarBinaryMax, Guid }

    sealed class ColumnInfo
    {
        public string Name;
        public ColKind Kind;
        public int MaxLength;          // bytes, for NVarChar and VarBinary
        public byte Precision, Scale;
        public bool Nullable, Identity, Key, Expression;
        public string BaseTable, BaseColumn;
        public int TableNumber;        // 1-based index into the TABNAME list, 0 for none
    }

    static class Tokens
    {
        /// <summary>
        /// Every string column is described with this one fixed collation, whereas SQL Server sends
        /// each column's own collation.
        /// </summary>
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };   // Latin1, case-insensitive

        public static void DoneToken(TdsWriter w, byte token, ushort status, ushort cmd, long count)
        {
            w.Byte(token);
            w.UShort(status);
            w.UShort(cmd);
            w.Long(count);
        }

        public static void Error(TdsWriter w, int number, byte cls, string message, string server, bool info = false)
        {
            // The state and the line number are always 1 and the procedure name is always empty in
            // this stub, whereas SQL Server fills them in from the statement that raised the
            // message.
            w.Sized(info ? (byte)0xAB : (byte)0xAA, t =>
            {
                t.Int(number);
                t.Byte(1);                 // state
                t.Byte(cls);
                t.UsVarchar(message);
                t.BVarchar(server);
                t.BVarchar("");
                t.Int(1);                  // line
            });
        }

        public static void EnvChange(TdsWriter w, byte type, string newValue, string oldValue)
        {
            w.Sized(0xE3, t => { t.Byte(type); t.BVarchar(newValue); t.BVarchar(oldValue); });
        }

        public static void EnvChangeBytes(TdsWriter w, byte type, byte[] newValue, byte[] oldValue)
        {
            w.Sized(0xE3, t =>
            {
                t.Byte(type);
                t.Byte((byte)newValue.Length); t.Bytes(newValue);
                t.Byte((byte)oldValue.Length); t.Bytes(oldValue);
            });
        }

        public static void LoginAck(TdsWriter w, uint tdsVersion, string program)
        {
            // The same fixed server version is acknowledged on every login, whereas SQL Server
            // reports the build it actually runs.
            w.Sized(0xAD, t =>
            {
                t.Byte(1);                                         // SQL interface
                t.Byte((byte)(tdsVersion >> 24)); t.Byte((byte)(tdsVersion >> 16));
                t.Byte((byte)(tdsVersion >> 8)); t.Byte((byte)tdsVersion);
                t.BVarchar(program);
                t.Byte(11); t.Byte(0); t.Byte(0x0B); t.Byte(0xB8);  // 11.0.3000
            });
        }

        public static void ReturnStatus(TdsWriter w, int value) { w.Byte(0x79); w.Int(value); }

        // ------------------------------------------------------------ result sets

        public static List<ColumnInfo> Columns(MySqlDataReader r)
        {
            var schema = r.GetColumnSchema();
            var cols = new List<ColumnInfo>();
            for (int i = 0; i < schema.Count; i++)
            {
                var s = (MySqlDbColumn)schema[i];
                var c = new ColumnInfo
                {
                    Name = s.ColumnName,
                    Nullable = s.AllowDBNull ?? true,
                    Identity = s.IsAutoIncrement ?? false,
                    Key = s.IsKey ?? false,
                    BaseTable = s.BaseTableName,
                    BaseColumn = s.BaseColumnName,
                };
                c.Expression = string.IsNullOrEmpty(c.BaseTable) || string.IsNullOrEmpty(c.BaseColumn);
                int size = s.ColumnSize ?? 0;
                switch (s.ProviderType)
                {
                    case MySqlDbType.Bool: c.Kind = ColKind.Bit; break;
                    case MySqlDbType.Bit: c.Kind = size <= 1 ? ColKind.Bit : ColKind.Int8; break;
                    case MySqlDbType.UByte: c.Kind = ColKind.Int1; break;
                    case MySqlDbType.Byte: case MySqlDbType.Int16: case MySqlDbType.Year: c.Kind = ColKind.Int2; break;
                    case MySqlDbType.UInt16: case MySqlDbType.Int24: case MySqlDbType.UInt24: case MySqlDbType.Int32: c.Kind = ColKind.Int4; break;
                    case MySqlDbType.UInt32: c.Kind = ColKind.Int8; break;
                    case MySqlDbType.Int64:
                        // an integer expression (a literal, COUNT(*), int + int) is SQL Server's int
                        c.Kind = c.Expression && size > 0 && size <= 21 ? ColKind.Int4 : ColKind.Int8; break;
                    case MySqlDbType.UInt64: c.Kind = ColKind.Decimal; c.Precision = 20; c.Scale = 0; break;
                    case MySqlDbType.Decimal: case MySqlDbType.NewDecimal:
                        c.Kind = ColKind.Decimal;
                        c.Scale = (byte)Math.Min(s.NumericScale ?? 0, 38);
                        c.Precision = (byte)Math.Max(c.Scale, Math.Min(s.NumericPrecision ?? 38, 38));
                        if (c.Precision == 0) c.Precision = 1;
                        break;
                    case MySqlDbType.Float: c.Kind = ColKind.Float4; break;
                    case MySqlDbType.Double: c.Kind = ColKind.Float8; break;
                    case MySqlDbType.DateTime: case MySqlDbType.Timestamp: case MySqlDbType.Date: case MySqlDbType.Newdate:
                        c.Kind = ColKind.DateTime; break;
                    case MySqlDbType.Guid: c.Kind = ColKind.Guid; break;
                    case MySqlDbType.Binary: case MySqlDbType.VarBinary: case MySqlDbType.TinyBlob: case MySqlDbType.Blob:
                    case MySqlDbType.MediumBlob: case MySqlDbType.LongBlob: case MySqlDbType.Geometry:
                        if (size > 0 && size <= 8000) { c.Kind = ColKind.VarBinary; c.MaxLength = size; }
                        else c.Kind = ColKind.VarBinaryMax;
                        break;
                    default:
                        if (size > 0 && size <= 4000) { c.Kind = ColKind.NVarChar; c.MaxLength = size * 2; }
                        else c.Kind = ColKind.NVarCharMax;
                        break;
                }
                cols.Add(c);
            }
            return cols;
        }

        public static void ColMetadata(TdsWriter w, List<ColumnInfo> cols)
        {
            w.Byte(0x81);
            w.UShort(cols.Count);
            foreach (var c in cols)
            {
                w.UInt(0);                                        // user type
                int flags = 0;
                if (c.Nullable) flags |= 0x01;
                // SqlClient reads the updatability as (flags & 0x0B) >> 2: 0x08 keeps the column writable
                if (!c.Expression && !c.Identity) flags |= 0x08;
                if (c.Identity) flags |= 0x10;
                if (c.Expression) flags |= 0x20;
                w.UShort(flags);
                TypeInfo(w, c);
                w.BVarchar(c.Name);
            }
        }

        // SQL Server sends a NOT NULL int, bit, float or datetime column with its fixed-length type
        // (no length byte in the rows) and a nullable one with the variable-length type.
        static bool Fixed(ColumnInfo c)
        {
            if (c.Nullable) return false;
            switch (c.Kind)
            {
                case ColKind.Int1: case ColKind.Int2: case ColKind.Int4: case ColKind.Int8: case ColKind.Bit:
                case ColKind.Float4: case ColKind.Float8: case ColKind.DateTime:
                    return true;
                default:
                    return false;
            }
        }

        static void TypeInfo(TdsWriter w, ColumnInfo c)
        {
            if (Fixed(c))
            {
                switch (c.Kind)
                {
                    case ColKind.Int1: w.Byte(0x30); break;
                    case ColKind.Int2: w.Byte(0x34); break;
                    case ColKind.Int4: w.Byte(0x38); break;
                    case ColKind.Int8: w.Byte(0x7F); break;
                    case ColKind.Bit: w.Byte(0x32); break;
                    case ColKind.Float4: w.Byte(0x3B); break;
                    case ColKind.Float8: w.Byte(0x3E); break;
                    case ColKind.DateTime: w.Byte(0x3D); break;
                }
                return;
            }
            switch (c.Kind)
            {
                case ColKind.Int1: w.Byte(0x26); w.Byte(1); break;
                case ColKind.Int2: w.Byte(0x26); w.Byte(2); break;
                case ColKind.Int4: w.Byte(0x26); w.Byte(4); break;
                case ColKind.Int8: w.Byte(0x26); w.Byte(8); break;
                case ColKind.Bit: w.Byte(0x68); w.Byte(1); break;
                case ColKind.Float4: w.Byte(0x6D); w.Byte(4); break;
                case ColKind.Float8: w.Byte(0x6D); w.Byte(8); break;
                case ColKind.DateTime: w.Byte(0x6F); w.Byte(8); break;
                case ColKind.Guid: w.Byte(0x24); w.Byte(16); break;
                case ColKind.Decimal: w.Byte(0x6A); w.Byte(DecimalLength(c.Precision)); w.Byte(c.Precision); w.Byte(c.Scale); break;
                case ColKind.NVarChar: w.Byte(0xE7); w.UShort(c.MaxLength); w.Bytes(Collation); break;
                case ColKind.NVarCharMax: w.Byte(0xE7); w.UShort(0xFFFF); w.Bytes(Collation); break;
                case ColKind.VarBinary: w.Byte(0xA5); w.UShort(c.MaxLength); break;
                case ColKind.VarBinaryMax: w.Byte(0xA5); w.UShort(0xFFFF); break;
            }
        }

        static byte DecimalLength(byte precision)
        {
            return (byte)(precision <= 9 ? 5 : precision <= 19 ? 9 : precision <= 28 ? 13 : 17);
        }

        // Browse-mode metadata (SET NO_BROWSETABLE ON): the base tables and, per column, its table,
        // whether it is part of the key and its base name.
        public static void BrowseInfo(TdsWriter w, List<ColumnInfo> cols, List<string> tables)
        {
            w.Sized(0xA4, t =>
            {
                // Every base table is named with the schema dbo, whereas SQL Server sends each
                // table's real schema in the two-part name.
                foreach (var name in tables) { t.Byte(2); t.UsVarchar("dbo"); t.UsVarchar(name); }
            });
            w.Sized(0xA5, t =>
            {
                for (int i = 0; i < cols.Count; i++)
                {
                    var c = cols[i];
                    bool different = !c.Expression && !string.Equals(c.BaseColumn, c.Name, StringComparison.Ordinal);
                    byte status = 0;
                    if (c.Expression) status |= 0x04;
                    if (c.Key) status |= 0x08;
                    if (different) status |= 0x20;
                    t.Byte((byte)(i + 1));
                    t.Byte((byte)c.TableNumber);
                    t.Byte(status);
                    if (different) t.BVarchar(c.BaseColumn);
                }
            });
        }

        static readonly DateTime Epoch = new DateTime(1900, 1, 1);

        public static void Row(TdsWriter w, MySqlDataReader r, List<ColumnInfo> cols)
        {
            var values = new object[cols.Count];
            for (int i = 0; i < cols.Count; i++)
            {
                if (r.IsDBNull(i)) continue;
                try { values[i] = r.GetValue(i); }
                catch (InvalidCastException) { continue; }
                if (cols[i].Kind == ColKind.Int4 && !(values[i] is bool))
                {
                    long x = Convert.ToInt64(values[i], CultureInfo.InvariantCulture);
                    if (x < int.MinValue || x > int.MaxValue)
                        throw new SqlError(8115, "Arithmetic overflow error converting expression to data type int.");
                }
            }
            w.Byte(0xD1);
            for (int i = 0; i < cols.Count; i++) Value(w, cols[i], values[i]);
        }

        public static void Value(TdsWriter w, ColumnInfo c, object v)
        {
            if (Fixed(c))
            {
                // no length byte; a NULL cannot occur in a NOT NULL column, 0 stands in if it does
                var tmp = new TdsWriter(null);
                Value(tmp, new ColumnInfo { Kind = c.Kind, Nullable = true }, v ?? (c.Kind == ColKind.DateTime ? (object)Epoch : 0));
                var b = tmp.ToArray();
                w.Bytes(b, 1, b.Length - 1);
                return;
            }
            switch (c.Kind)
            {
                case ColKind.Int1: case ColKind.Int2: case ColKind.Int4: case ColKind.Int8:
                    {
                        int n = c.Kind == ColKind.Int1 ? 1 : c.Kind == ColKind.Int2 ? 2 : c.Kind == ColKind.Int4 ? 4 : 8;
                        if (v == null) { w.Byte(0); return; }
                        long x = v is bool b ? (b ? 1 : 0) : v is ulong u ? (long)u : Convert.ToInt64(v, CultureInfo.InvariantCulture);
                        w.Byte((byte)n);
                        var bytes = BitConverter.GetBytes(x);
                        w.Bytes(bytes, 0, n);
                        return;
                    }
                case ColKind.Bit:
                    if (v == null) { w.Byte(0); return; }
                    w.Byte(1);
                    w.Byte((byte)(v is bool bb ? (bb ? 1 : 0) : Convert.ToInt64(v, CultureInfo.InvariantCulture) != 0 ? 1 : 0));
                    return;
                case ColKind.Float4:
                    if (v == null) { w.Byte(0); return; }
                    w.Byte(4); w.Bytes(BitConverter.GetBytes(Convert.ToSingle(v, CultureInfo.InvariantCulture)));
                    return;
                case ColKind.Float8:
                    if (v == null) { w.Byte(0); return; }
                    w.Byte(8); w.Bytes(BitConverter.GetBytes(Convert.ToDouble(v, CultureInfo.InvariantCulture)));
                    return;
                case ColKind.DateTime:
                    {
                        if (v == null) { w.Byte(0); return; }
                        var d = v is DateTime dt ? dt : Convert.ToDateTime(v, CultureInfo.InvariantCulture);
                        var span = d - Epoch;
                        int days = (int)Math.Floor(span.TotalDays);
                        var rest = d - Epoch.AddDays(days);
                        uint ticks = (uint)Math.Round(rest.Ticks * 300.0 / TimeSpan.TicksPerSecond);
                        if (ticks >= 300u * 86400u) { days++; ticks = 0; }
                        w.Byte(8); w.Int(days); w.UInt(ticks);
                        return;
                    }
                case ColKind.Guid:
                    if (v == null) { w.Byte(0); return; }
                    w.Byte(16); w.Bytes((v is Guid g ? g : new Guid(v.ToString())).ToByteArray());
                    return;
                case ColKind.Decimal:
                    {
                        if (v == null) { w.Byte(0); return; }
                        decimal m = v is decimal dd ? dd : Convert.ToDecimal(v, CultureInfo.InvariantCulture);
                        var unscaled = Unscaled(m, c.Scale);
                        int len = DecimalLength(c.Precision);
                        w.Byte((byte)len);
                        w.Byte((byte)(unscaled.Sign < 0 ? 0 : 1));
                        var mag = BigInteger.Abs(unscaled).ToByteArray();
                        var outb = new byte[len - 1];
                        Array.Copy(mag, outb, Math.Min(mag.Length, outb.Length));
                        w.Bytes(outb);
                        return;
                    }
                case ColKind.NVarChar:
                    {
                        if (v == null) { w.UShort(0xFFFF); return; }
                        var bytes = Encoding.Unicode.GetBytes(Text(v));
                        w.UShort(bytes.Length); w.Bytes(bytes);
                        return;
                    }
                case ColKind.VarBinary:
                    {
                        if (v == null) { w.UShort(0xFFFF); return; }
                        var bytes = v as byte[] ?? Encoding.UTF8.GetBytes(Text(v));
                        w.UShort(bytes.Length); w.Bytes(bytes);
                        return;
                    }
                case ColKind.NVarCharMax:
                case ColKind.VarBinaryMax:
                    {
                        if (v == null) { w.ULong(0xFFFFFFFFFFFFFFFFUL); return; }
                        var bytes = c.Kind == ColKind.NVarCharMax ? Encoding.Unicode.GetBytes(Text(v)) : v as byte[] ?? Encoding.UTF8.GetBytes(Text(v));
                        w.ULong((ulong)bytes.Length);
                        if (bytes.Length > 0) { w.Int(bytes.Length); w.Bytes(bytes); }
                        w.Int(0);
                        return;
                    }
            }
        }

        static string Text(object v)
        {
            if (v is string s) return s;
            if (v is byte[] b) return Encoding.UTF8.GetString(b);
            if (v is DateTime d) return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
            if (v is TimeSpan ts) return ts.ToString();
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        static BigInteger Unscaled(decimal m, int scale)
        {
            int[] bits = decimal.GetBits(m);
            var mant = new BigInteger((uint)bits[0]) | (new BigInteger((uint)bits[1]) << 32) | (new BigInteger((uint)bits[2]) << 64);
            int e = (bits[3] >> 16) & 0xFF;
            if (bits[3] < 0) mant = -mant;
            if (scale >= e) return mant * BigInteger.Pow(10, scale - e);
            var div = BigInteger.Pow(10, e - scale);
            var q = BigInteger.DivRem(mant, div, out var rem);
            if (BigInteger.Abs(rem) * 2 >= div) q += mant.Sign;
            return q;
        }

        // ------------------------------------------------------------ RPC parameters

        public sealed class Param
        {
            public string Name;
            public object Value;          // DBNull.Value for NULL
            public TypeClass Class;
            public MySqlDbType DbType;
        }

        // Reads one parameter value: TYPE_INFO followed by its data.
        public static Param ReadParam(TdsReader r)
        {
            var p = new Param { Name = r.BVarchar() };
            r.Byte();                                              // status flags
            byte type = r.Byte();
            object v;
            switch (type)
            {
                case 0x1F: v = null; p.Class = TypeClass.Null; break;                           // NULL
                case 0x30: v = r.Byte(); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.UByte; break;
                case 0x32: v = r.Byte() != 0; p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Bool; break;
                case 0x34: v = (short)r.UShort(); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Int16; break;
                case 0x38: v = r.Int(); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Int32; break;
                case 0x7F: v = r.Long(); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Int64; break;
                case 0x3B: v = BitConverter.ToSingle(r.Bytes(4), 0); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Float; break;
                case 0x3E: v = BitConverter.ToDouble(r.Bytes(8), 0); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Double; break;
                case 0x3C: v = Money(r, 8); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Decimal; break;
                case 0x7A: v = Money(r, 4); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Decimal; break;
                case 0x3D: v = DateTimeValue(r, 8); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.DateTime; break;
                case 0x3A: v = DateTimeValue(r, 4); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.DateTime; break;
                case 0x26:                                                                         // INTN
                    {
                        r.Byte();
                        int n = r.Byte();
                        p.Class = TypeClass.Numeric;
                        p.DbType = MySqlDbType.Int64;
                        v = n == 0 ? null : n == 1 ? (object)r.Byte() : n == 2 ? (short)r.UShort() : n == 4 ? (object)r.Int() : r.Long();
                        break;
                    }
                case 0x68:                                                                         // BITN
                    { r.Byte(); int n = r.Byte(); v = n == 0 ? null : (object)(r.Byte() != 0); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Bool; break; }
                case 0x6D:                                                                         // FLTN
                    {
                        r.Byte(); int n = r.Byte();
                        v = n == 0 ? null : n == 4 ? (object)BitConverter.ToSingle(r.Bytes(4), 0) : BitConverter.ToDouble(r.Bytes(8), 0);
                        p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Double; break;
                    }
                case 0x6E:                                                                         // MONEYN
                    { r.Byte(); int n = r.Byte(); v = n == 0 ? null : (object)Money(r, n); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Decimal; break; }
                case 0x6F:                                                                         // DATETIMN
                    { r.Byte(); int n = r.Byte(); v = n == 0 ? null : (object)DateTimeValue(r, n); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.DateTime; break; }
                case 0x6A: case 0x6C: case 0x37: case 0x3F:                                        // DECIMALN / NUMERICN
                    {
                        r.Byte(); r.Byte(); byte scale = r.Byte();
                        int n = r.Byte();
                        if (n == 0) v = null;
                        else
                        {
                            bool positive = r.Byte() == 1;
                            var mag = r.Bytes(n - 1);
                            var big = new BigInteger(Concat(mag, new byte[] { 0 }));
                            if (!positive) big = -big;
                            v = (decimal)big / (decimal)BigInteger.Pow(10, scale);
                        }
                        p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Decimal; break;
                    }
                case 0x28:                                                                         // DATE
                    { int n = r.Byte(); v = n == 0 ? null : (object)new DateTime(1, 1, 1).AddDays(Int3(r)); p.Class = TypeClass.Numeric; p.DbType = MySqlDbType.Date; break; }
                case 0x29: case 0x2A: case 0x2B:                                                   // TIME, DATETIME2, DATETIMEOFFSET
                    {
                        byte scale = r.Byte();
                        int n = r.Byte();
                        if (n == 0) { v = null; }
                        else
                        {
                            int tl = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                            var tb = r.Bytes(tl);
                            long t = 0;
                            for (int k = tl - 1; k >= 0; k--) t = (t << 8) | tb[k];
                            for (int k = scale; k < 7; k++) t *= 10;
                            var time = new TimeSpan(t);
                            if (type == 0x29) v = time;
                            else
                            {
                                var date = new DateTime(1, 1, 1).AddDays(Int3(r)).Add(time);
                                if (type == 0x2B) { short off = (short)r.UShort(); date = date.AddMinutes(off); }
                                v = date;
                            }
                        }
                        p.Class = TypeClass.Numeric; p.DbType = type == 0x29 ? MySqlDbType.Time : MySqlDbType.DateTime; break;
                    }
                case 0x24:                                                                         // GUID
                    { r.Byte(); int n = r.Byte(); v = n == 0 ? null : (object)new Guid(r.Bytes(16)).ToString(); p.Class = TypeClass.String; p.DbType = MySqlDbType.VarChar; break; }
                case 0xE7: case 0xA7: case 0xEF: case 0xAF:                                        // (N)VARCHAR, (N)CHAR
                    {
                        int max = r.UShort();
                        var coll = r.Bytes(5);
                        bool unicode = type == 0xE7 || type == 0xEF;
                        byte[] data = max == 0xFFFF ? Plp(r) : ShortData(r);
                        v = data == null ? null : unicode ? Encoding.Unicode.GetString(data) : CodePage(coll).GetString(data);
                        p.Class = TypeClass.String; p.DbType = MySqlDbType.VarChar; break;
                    }
                case 0xA5: case 0xAD:                                                              // VARBINARY, BINARY
                    {
                        int max = r.UShort();
                        v = max == 0xFFFF ? Plp(r) : ShortData(r);
                        p.Class = TypeClass.Unknown; p.DbType = MySqlDbType.Blob; break;
                    }
                case 0x63: case 0x23: case 0x22:                                                   // NTEXT, TEXT, IMAGE
                    {
                        r.Int();                                                                   // max length
                        byte[] coll = type == 0x22 ? null : r.Bytes(5);
                        int n = r.Int();
                        var data = n == -1 ? null : r.Bytes(n);
                        if (type == 0x22) { v = data; p.Class = TypeClass.Unknown; p.DbType = MySqlDbType.Blob; }
                        else
                        {
                            v = data == null ? null : type == 0x63 ? Encoding.Unicode.GetString(data) : CodePage(coll).GetString(data);
                            p.Class = TypeClass.String; p.DbType = MySqlDbType.LongText;
                        }
                        break;
                    }
                default:
                    // Parameter types that SQL Server accepts in an RPC call, such as xml (0xF1),
                    // sql_variant (0x62) or table-valued parameters (0xF3), end here with error
                    // 8016.
                    throw new SqlError(8016, "The parameter type 0x" + type.ToString("X2") + " is not supported by this server.");
            }
            p.Value = v ?? DBNull.Value;
            return p;
        }

        static byte[] Concat(byte[] a, byte[] b) { var c = new byte[a.Length + b.Length]; a.CopyTo(c, 0); b.CopyTo(c, a.Length); return c; }

        static int Int3(TdsReader r) { return r.Byte() | (r.Byte() << 8) | (r.Byte() << 16); }

        static Encoding CodePage(byte[] collation)
        {
            // The collation argument is ignored, so every non-Unicode string is decoded as code
            // page 1252, or as UTF-8 where that encoding is not available. SQL Server instead
            // decodes with the code page that the collation names.
            try { return Encoding.GetEncoding(1252); } catch (Exception) { return Encoding.UTF8; }
        }

        static decimal Money(TdsReader r, int n)
        {
            long raw = n == 4 ? r.Int() : ((long)r.Int() << 32) | r.UInt();
            return raw / 10000m;
        }

        static DateTime DateTimeValue(TdsReader r, int n)
        {
            if (n == 4) { int days = r.UShort(); int minutes = r.UShort(); return Epoch.AddDays(days).AddMinutes(minutes); }
            int d = r.Int();
            uint ticks = r.UInt();
            return Epoch.AddDays(d).AddTicks((long)Math.Round(ticks * (double)TimeSpan.TicksPerSecond / 300.0)).RoundMs();
        }

        static DateTime RoundMs(this DateTime d) { return new DateTime((d.Ticks + 5000) / 10000 * 10000); }

        static byte[] ShortData(TdsReader r)
        {
            int n = r.UShort();
            return n == 0xFFFF ? null : r.Bytes(n);
        }

        static byte[] Plp(TdsReader r)
        {
            ulong total = r.ULong();
            if (total == 0xFFFFFFFFFFFFFFFFUL) return null;
            var ms = new System.IO.MemoryStream();
            while (true)
            {
                int n = r.Int();
                if (n == 0) break;
                ms.Write(r.Buf, r.Pos, n);
                r.Pos += n;
            }
            return ms.ToArray();
        }
    }
}
