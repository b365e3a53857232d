// SQL Server stand-in: TDS 7.4 wire format. Reads client packets into messages and writes the server's
// token stream (LOGINACK, ENVCHANGE, COLMETADATA, ROW, RETURNSTATUS, RETURNVALUE, DONE, ERROR, INFO) and the
// column/parameter types the suite uses.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>Packet types and token numbers of TDS.</summary>
    static class TdsConst
    {
        public const byte SqlBatch = 1, Rpc = 3, Reply = 4, Attention = 6, TransactionManager = 14, Login7 = 16, PreLogin = 18;
        public const byte INTN = 0x26, BITN = 0x68, FLTN = 0x6D, DECIMALN = 0x6A, NUMERICN = 0x6C, MONEYN = 0x6E, DATETIMN = 0x6F,
            GUID = 0x24, NVARCHAR = 0xE7, NCHAR = 0xEF, BIGVARCHAR = 0xA7, BIGCHAR = 0xAF, BIGVARBINARY = 0xA5, BIGBINARY = 0xAD,
            DATEN = 0x28, TIMEN = 0x29, DATETIME2N = 0x2A, DATETIMEOFFSETN = 0x2B, TEXT = 0x23, NTEXT = 0x63, IMAGE = 0x22,
            INT1 = 0x30, BIT = 0x32, INT2 = 0x34, INT4 = 0x38, DATETIM4 = 0x3A, FLT4 = 0x3B, MONEY = 0x3C, DATETIME = 0x3D, FLT8 = 0x3E,
            MONEY4 = 0x7A, INT8 = 0x7F;
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        public static readonly DateTime BaseDate = new DateTime(1900, 1, 1);
    }

    /// <summary>One client message (all packets up to end-of-message).</summary>
    class TdsMessage
    {
        public byte Type;
        public bool ResetConnection;
        public byte[] Data;
    }

    /// <summary>Reads messages from and writes replies to one client stream.</summary>
    class TdsStream
    {
        readonly Stream _s;
        public int PacketSize = 4096;
        public TdsStream(Stream s) { _s = s; }

        public TdsMessage Read()
        {
            var body = new MemoryStream();
            var msg = new TdsMessage();
            while (true)
            {
                var head = ReadExact(8);
                if (head == null) return null;
                msg.Type = head[0];
                if ((head[1] & 0x18) != 0) msg.ResetConnection = true;
                int len = (head[2] << 8) | head[3];
                var data = ReadExact(len - 8);
                if (data == null) return null;
                body.Write(data, 0, data.Length);
                if ((head[1] & 0x01) != 0) break;
            }
            msg.Data = body.ToArray();
            return msg;
        }

        byte[] ReadExact(int n)
        {
            var b = new byte[n];
            int got = 0;
            while (got < n)
            {
                int r = _s.Read(b, got, n - got);
                if (r <= 0) return null;
                got += r;
            }
            return b;
        }

        public void Write(byte type, byte[] payload)
        {
            int max = PacketSize - 8, off = 0;
            byte id = 1;
            do
            {
                int n = Math.Min(max, payload.Length - off);
                bool last = off + n >= payload.Length;
                var p = new byte[n + 8];
                p[0] = type; p[1] = (byte)(last ? 1 : 0);
                p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8);
                // Packet header bytes 4 and 5 (the SPID) and byte 7 (the window) stay zero here,
                // whereas SQL Server writes the session's SPID into the header of every reply
                // packet.
                p[6] = id++;
                Buffer.BlockCopy(payload, off, p, 8, n);
                _s.Write(p, 0, p.Length);
                off += n;
            } while (off < payload.Length);
            _s.Flush();
        }
    }

    /// <summary>Little-endian reader over a message body.</summary>
    class TdsReader
    {
        readonly byte[] _b;
        public int Pos;
        public TdsReader(byte[] b, int pos = 0) { _b = b; Pos = pos; }
        public bool AtEnd => Pos >= _b.Length;
        public byte Byte() => _b[Pos++];
        public ushort UShort() { var v = BitConverter.ToUInt16(_b, Pos); Pos += 2; return v; }
        public int Int() { var v = BitConverter.ToInt32(_b, Pos); Pos += 4; return v; }
        public uint UInt() { var v = BitConverter.ToUInt32(_b, Pos); Pos += 4; return v; }
        public long Long() { var v = BitConverter.ToInt64(_b, Pos); Pos += 8; return v; }
        public byte[] Bytes(int n) { var r = new byte[n]; Buffer.BlockCopy(_b, Pos, r, 0, n); Pos += n; return r; }
        public string UStr(int chars) { var s = Encoding.Unicode.GetString(_b, Pos, chars * 2); Pos += chars * 2; return s; }
        public string BVarChar() => UStr(Byte());
        public string UsVarChar() => UStr(UShort());

        /// <summary>Reads a TYPE_INFO and the value that follows it (RPC parameters).</summary>
        public object TypedValue(out string typeName)
        {
            byte t = Byte();
            switch (t)
            {
                case TdsConst.INTN: case TdsConst.BITN: case TdsConst.FLTN: case TdsConst.MONEYN: case TdsConst.DATETIMN: case TdsConst.GUID:
                    {
                        int max = Byte();
                        int len = Byte();
                        typeName = t == TdsConst.BITN ? "bit" : t == TdsConst.FLTN ? (max == 4 ? "real" : "float") : t == TdsConst.DATETIMN ? "datetime" : t == TdsConst.GUID ? "uniqueidentifier" : t == TdsConst.MONEYN ? "money"
                            : max == 1 ? "tinyint" : max == 2 ? "smallint" : max == 8 ? "bigint" : "int";
                        return len == 0 ? null : Fixed(t, len);
                    }
                case TdsConst.INT1: case TdsConst.BIT: case TdsConst.INT2: case TdsConst.INT4: case TdsConst.INT8: case TdsConst.FLT4: case TdsConst.FLT8: case TdsConst.DATETIME: case TdsConst.DATETIM4: case TdsConst.MONEY: case TdsConst.MONEY4:
                    {
                        int len = t == TdsConst.INT1 || t == TdsConst.BIT ? 1 : t == TdsConst.INT2 ? 2 : t == TdsConst.INT4 || t == TdsConst.FLT4 || t == TdsConst.DATETIM4 || t == TdsConst.MONEY4 ? 4 : 8;
                        byte nt = t == TdsConst.BIT ? TdsConst.BITN : t == TdsConst.FLT4 || t == TdsConst.FLT8 ? TdsConst.FLTN : t == TdsConst.DATETIME || t == TdsConst.DATETIM4 ? TdsConst.DATETIMN : t == TdsConst.MONEY || t == TdsConst.MONEY4 ? TdsConst.MONEYN : TdsConst.INTN;
                        typeName = "int";
                        return Fixed(nt, len);
                    }
                case TdsConst.DECIMALN: case TdsConst.NUMERICN:
                    {
                        Byte(); int prec = Byte(); int scale = Byte();
                        typeName = "decimal(" + prec + "," + scale + ")";
                        int len = Byte();
                        if (len == 0) return null;
                        bool pos = Byte() == 1;
                        var mag = Bytes(len - 1);
                        var ints = new int[4];
                        for (int i = 0; i < mag.Length && i < 12; i++) ints[i / 4] |= mag[i] << (8 * (i % 4));
                        return new decimal(ints[0], ints[1], ints[2], !pos, (byte)scale);
                    }
                case TdsConst.NVARCHAR: case TdsConst.NCHAR: case TdsConst.BIGVARCHAR: case TdsConst.BIGCHAR:
                    {
                        int max = UShort(); Bytes(5);
                        typeName = "nvarchar";
                        var raw = max == 0xFFFF ? Plp() : Short();
                        if (raw == null) return null;
                        return t == TdsConst.NVARCHAR || t == TdsConst.NCHAR ? Encoding.Unicode.GetString(raw) : Encoding.GetEncoding(1252).GetString(raw);
                    }
                case TdsConst.BIGVARBINARY: case TdsConst.BIGBINARY:
                    {
                        int max = UShort();
                        typeName = "varbinary";
                        return max == 0xFFFF ? Plp() : Short();
                    }
                case TdsConst.TEXT: case TdsConst.NTEXT: case TdsConst.IMAGE:
                    {
                        Int();
                        if (t != TdsConst.IMAGE) Bytes(5);
                        typeName = t == TdsConst.IMAGE ? "varbinary" : "nvarchar";
                        int len = Int();
                        if (len == -1) return null;
                        var raw = Bytes(len);
                        return t == TdsConst.IMAGE ? (object)raw : t == TdsConst.NTEXT ? Encoding.Unicode.GetString(raw) : Encoding.GetEncoding(1252).GetString(raw);
                    }
                case TdsConst.DATETIME2N: case TdsConst.DATEN: case TdsConst.TIMEN: case TdsConst.DATETIMEOFFSETN:
                    {
                        int scale = t == TdsConst.DATEN ? 0 : Byte();
                        typeName = "datetime";
                        int len = Byte();
                        if (len == 0) return null;
                        var raw = Bytes(len);
                        long ticks = 0; int tl = t == TdsConst.DATEN ? 0 : (scale <= 2 ? 3 : scale <= 4 ? 4 : 5);
                        for (int i = tl - 1; i >= 0; i--) ticks = ticks * 256 + raw[i];
                        for (int i = scale; i < 7; i++) ticks *= 10;
                        if (t == TdsConst.TIMEN) return new TimeSpan(ticks);
                        int days = raw[tl] | raw[tl + 1] << 8 | raw[tl + 2] << 16;
                        return new DateTime(1, 1, 1).AddDays(days).AddTicks(ticks);
                    }
                default:
                    // Types such as xml, sql_variant and table-valued parameters are refused here,
                    // though SQL Server accepts them as RPC parameters.
                    throw new NotSupportedException("parameter type 0x" + t.ToString("X2") + " is not supported");
            }
        }

        object Fixed(byte t, int len)
        {
            switch (t)
            {
                case TdsConst.INTN:
                    return len == 1 ? Byte() : len == 2 ? (short)UShort() : len == 4 ? Int() : (object)Long();
                case TdsConst.BITN: return Byte() != 0;
                case TdsConst.FLTN: { if (len == 4) { var f = BitConverter.ToSingle(_b, Pos); Pos += 4; return f; } var d = BitConverter.ToDouble(_b, Pos); Pos += 8; return d; }
                case TdsConst.MONEYN: { long v = len == 4 ? Int() : ((long)Int() << 32) | UInt(); return v / 10000m; }
                case TdsConst.DATETIMN:
                    if (len == 4) { int d4 = UShort(); int m = UShort(); return TdsConst.BaseDate.AddDays(d4).AddMinutes(m); }
                    { int days = Int(); uint tk = UInt(); return TdsConst.BaseDate.AddDays(days).AddMilliseconds(Math.Round(tk * 10 / 3.0)); }
                case TdsConst.GUID: return new Guid(Bytes(16));
            }
            throw new NotSupportedException();
        }

        byte[] Short()
        {
            int len = UShort();
            return len == 0xFFFF ? null : Bytes(len);
        }

        byte[] Plp()
        {
            ulong total = (ulong)Long();
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            while (true)
            {
                int n = Int();
                if (n == 0) break;
                ms.Write(Bytes(n), 0, n);
            }
            return ms.ToArray();
        }
    }

    /// <summary>A result column as sent in COLMETADATA.</summary>
    class TdsColumn
    {
        public string Name;
        public byte Type;      // INTN, BITN, FLTN, DECIMALN, DATETIMN, GUID, NVARCHAR, BIGVARBINARY
        public int Size;       // INTN/FLTN byte size; NVARCHAR/BIGVARBINARY: 0xFFFF = max (PLP)
        public byte Precision = 38, Scale;
    }

    /// <summary>Builds a reply token stream.</summary>
    class TdsWriter
    {
        readonly MemoryStream _m = new MemoryStream();
        public byte[] ToArray() => _m.ToArray();
        public int Length => (int)_m.Length;

        public void Byte(int b) => _m.WriteByte((byte)b);
        public void UShort(int v) { Byte(v); Byte(v >> 8); }
        public void Int(int v) => Bytes(BitConverter.GetBytes(v));
        public void Long(long v) => Bytes(BitConverter.GetBytes(v));
        public void Bytes(byte[] b) => _m.Write(b, 0, b.Length);
        public void BVarChar(string s) { s = s ?? ""; Byte(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void UsVarChar(string s) { s = s ?? ""; UShort(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(int type, string newValue, string oldValue)
        {
            var n = Encoding.Unicode.GetBytes(newValue); var o = Encoding.Unicode.GetBytes(oldValue);
            Byte(0xE3); UShort(3 + n.Length + o.Length); Byte(type);
            Byte(newValue.Length); Bytes(n); Byte(oldValue.Length); Bytes(o);
        }

        public void EnvChangeBinary(int type, byte[] newValue, byte[] oldValue)
        {
            Byte(0xE3); UShort(3 + newValue.Length + oldValue.Length); Byte(type);
            Byte(newValue.Length); Bytes(newValue); Byte(oldValue.Length); Bytes(oldValue);
        }

        public void LoginAck()
        {
            const string prog = "Microsoft SQL Server";
            Byte(0xAD); UShort(1 + 4 + 1 + prog.Length * 2 + 4);
            // The interface, TDS version and program version bytes are fixed here, whereas SQL
            // Server sends the values of the build it actually runs.
            Byte(1); Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 });
            BVarChar(prog); Bytes(new byte[] { 13, 0, 0x06, 0x40 });
        }

        public int LastDone = -1;

        public void Done(byte token, int status, int curCmd, long count)
        {
            LastDone = Length;
            Byte(token); UShort(status); UShort(curCmd); Long(count);
        }

        /// <summary>Clears DONE_MORE on the last DONE token written.</summary>
        public void ClearMore()
        {
            if (LastDone < 0) return;
            long at = _m.Position;
            _m.Position = LastDone + 1;
            int b = _m.ReadByte();
            _m.Position = LastDone + 1;
            _m.WriteByte((byte)(b & ~1));
            _m.Position = at;
        }

        public void Error(int number, int cls, string message, string server, string proc)
        {
            var body = new TdsWriter();
            // State and line number are always 1 here, while SQL Server sends the error's own
            // state and the line of the batch or procedure that raised it.
            body.Int(number); body.Byte(1); body.Byte(cls); body.UsVarChar(message); body.BVarChar(server); body.BVarChar(proc ?? ""); body.Int(1);
            Byte(cls <= 10 ? 0xAB : 0xAA); UShort(body.Length); Bytes(body.ToArray());   // class 10 and below: INFO
        }

        public void ReturnStatus(int value) { Byte(0x79); Int(value); }

        public void ColMetadata(IList<TdsColumn> cols)
        {
            Byte(0x81); UShort(cols.Count);
            foreach (var c in cols)
            {
                Int(0); UShort(0x0001 | 0x0008);
                TypeInfo(c);
                BVarChar(c.Name);
            }
        }

        public void TypeInfo(TdsColumn c)
        {
            Byte(c.Type);
            switch (c.Type)
            {
                case TdsConst.INTN: case TdsConst.FLTN: case TdsConst.DATETIMN: case TdsConst.BITN: case TdsConst.GUID: Byte(c.Size); break;
                // The maximum length is always 17 here, while SQL Server sends 5, 9, 13 or 17
                // according to the column's precision.
                case TdsConst.DECIMALN: Byte(17); Byte(c.Precision); Byte(c.Scale); break;
                // Every NVARCHAR column carries the same fixed collation here, whereas SQL Server
                // sends the collation of each column.
                case TdsConst.NVARCHAR: UShort(c.Size); Bytes(TdsConst.Collation); break;
                case TdsConst.BIGVARBINARY: UShort(c.Size); break;
            }
        }

        /// <summary>Writes one value in the format of its column (TYPE_VARBYTE).</summary>
        public void Value(TdsColumn c, object v)
        {
            bool isNull = v == null || v is DBNull;
            switch (c.Type)
            {
                case TdsConst.INTN:
                    if (isNull) { Byte(0); break; }
                    Byte(c.Size);
                    long l = Convert.ToInt64(v);
                    if (c.Size == 1) Byte((byte)l); else if (c.Size == 2) UShort((short)l); else if (c.Size == 4) Int((int)l); else Long(l);
                    break;
                case TdsConst.BITN:
                    if (isNull) { Byte(0); break; }
                    Byte(1); Byte(Convert.ToBoolean(v is string s0 ? (object)(s0 == "1" || s0.ToLowerInvariant() == "true") : v) ? 1 : 0);
                    break;
                case TdsConst.FLTN:
                    if (isNull) { Byte(0); break; }
                    Byte(c.Size);
                    if (c.Size == 4) Bytes(BitConverter.GetBytes(Convert.ToSingle(v))); else Bytes(BitConverter.GetBytes(Convert.ToDouble(v)));
                    break;
                case TdsConst.DECIMALN:
                    {
                        if (isNull) { Byte(0); break; }
                        decimal d = Math.Round(Convert.ToDecimal(v), c.Scale);
                        for (int i = 0; i < c.Scale; i++) d *= 10;
                        d = decimal.Truncate(d);
                        var bits = decimal.GetBits(d);
                        // Every non-null decimal goes out as 17 bytes with a 16-byte magnitude, a
                        // form SQL Server uses only for precision 29 to 38; for smaller precision
                        // it sends 5, 9 or 13 bytes.
                        Byte(17); Byte(d < 0 ? 0 : 1);
                        Int(bits[0]); Int(bits[1]); Int(bits[2]); Int(0);
                        break;
                    }
                case TdsConst.DATETIMN:
                    {
                        if (isNull) { Byte(0); break; }
                        DateTime dt = v is DateTime x ? x : Sql.ParseDate(Convert.ToString(v));
                        int days = (int)(dt.Date - TdsConst.BaseDate).TotalDays;
                        uint ticks = (uint)Math.Round((dt - dt.Date).TotalMilliseconds * 0.3);
                        Byte(8); Int(days); Int((int)ticks);
                        break;
                    }
                case TdsConst.GUID:
                    if (isNull) { Byte(0); break; }
                    Byte(16); Bytes(v is Guid g ? g.ToByteArray() : v is byte[] gb ? gb : new Guid(Convert.ToString(v)).ToByteArray());
                    break;
                case TdsConst.NVARCHAR:
                case TdsConst.BIGVARBINARY:
                    {
                        byte[] raw = isNull ? null : c.Type == TdsConst.NVARCHAR ? Encoding.Unicode.GetBytes(Sql.ToText(v)) : v as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(v));
                        if (c.Size == 0xFFFF)
                        {
                            if (raw == null) { Long(-1); break; }
                            Long(raw.Length);
                            if (raw.Length > 0) { Int(raw.Length); Bytes(raw); }
                            Int(0);
                        }
                        else
                        {
                            if (raw == null) { UShort(0xFFFF); break; }
                            UShort(raw.Length); Bytes(raw);
                        }
                        break;
                    }
            }
        }
    }
}
