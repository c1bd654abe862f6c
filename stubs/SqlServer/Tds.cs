// Stand-in for Microsoft SQL Server: the TDS 7.4 wire format (packets, tokens, column types) as System.Data.SqlClient speaks it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

static class PacketType { public const byte Batch = 0x01, Rpc = 0x03, Reply = 0x04, Attention = 0x06, Login7 = 0x10, PreLogin = 0x12; }

/// <summary>Reads whole messages (packets up to end-of-message) and writes replies cut into packets.</summary>
sealed class PacketStream
{
    readonly Stream s;
    public int PacketSize = 4096;
    public PacketStream(Stream s) { this.s = s; }

    /// <summary>The next message: its type, the status of its first packet, and its data; null at end of stream.</summary>
    public (byte Type, byte Status, byte[] Data)? Read()
    {
        var data = new MemoryStream();
        byte type = 0, status0 = 0;
        for (bool first = true; ; first = false)
        {
            var h = new byte[8];
            if (!Fill(h)) return null;
            int len = (h[2] << 8) | h[3];
            var body = new byte[len - 8];
            if (!Fill(body)) return null;
            data.Write(body);
            if (first) { type = h[0]; status0 = h[1]; }
            if ((h[1] & 0x01) != 0) return (type, status0, data.ToArray());
        }
    }

    bool Fill(byte[] buf)
    {
        for (int n = 0; n < buf.Length;)
        {
            int r = s.Read(buf, n, buf.Length - n);
            if (r <= 0) return false;
            n += r;
        }
        return true;
    }

    public void Write(byte type, byte[] data)
    {
        int max = PacketSize - 8, id = 1;
        for (int off = 0; ; off += max)
        {
            int n = Math.Min(max, data.Length - off);
            bool last = off + n >= data.Length;
            // The two SPID bytes are always zero here, where SQL Server puts the session's process
            // id.
            var h = new byte[] { type, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, (byte)id++, 0 };
            s.Write(h);
            s.Write(data, off, n);
            if (last) break;
        }
        s.Flush();
    }
}

static class Done { public const ushort Final = 0x00, More = 0x01, Error = 0x02, Count = 0x10, Attention = 0x20; }

/// <summary>Builds a reply: a sequence of tokens.</summary>
sealed class TokenWriter
{
    public readonly BinaryWriter W = new(new MemoryStream(), Encoding.Unicode);
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

    public byte[] ToArray() => ((MemoryStream)W.BaseStream).ToArray();
    public void Clear() => W.BaseStream.SetLength(0);

    public void BVarChar(string s) { W.Write((byte)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }
    public void UsVarChar(string s) { W.Write((ushort)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }

    /// <summary>A token with a ushort length before its body.</summary>
    public void Sized(byte token, Action<TokenWriter> body)
    {
        var inner = new TokenWriter();
        body(inner);
        var b = inner.ToArray();
        W.Write(token); W.Write((ushort)b.Length); W.Write(b);
    }

    public void EnvChange(byte type, string now, string before) => Sized(0xE3, t => { t.W.Write(type); t.BVarChar(now); t.BVarChar(before); });
    public void EnvChange(byte type, byte[] now, byte[] before) => Sized(0xE3, t => { t.W.Write(type); t.W.Write((byte)now.Length); t.W.Write(now); t.W.Write((byte)before.Length); t.W.Write(before); });

    public void Error(int number, byte cls, string message) => Sized(0xAA, t =>
    {
        t.W.Write(number); t.W.Write((byte)1); t.W.Write(cls);
        t.UsVarChar(message); t.BVarChar("STANDIN"); t.BVarChar(""); t.W.Write(1);
    });

    public void Done(byte token, ushort status, ushort curCmd, long count) { W.Write(token); W.Write(status); W.Write(curCmd); W.Write(count); }
}

/// <summary>Column types on the wire: TYPE_INFO and values for SQL Server's types, and reading the typed parameters of an RPC.</summary>
static class Wire
{
    const byte Bit = 0x32, Int2 = 0x34, Int4 = 0x38, DateTime4 = 0x3D, Flt8 = 0x3E, Money = 0x3C, Int8 = 0x7F,
        IntN = 0x26, BitN = 0x68, FltN = 0x6D, MoneyN = 0x6E, DateTimeN = 0x6F, DecimalN = 0x6A, NumericN = 0x6C, NVarChar = 0xE7, VarBinary = 0xA5;
    static readonly DateTime Epoch = new(1900, 1, 1);

    static int Size(SqlKind k) => k switch { SqlKind.SmallInt => 2, SqlKind.Int => 4, SqlKind.Bit => 1, _ => 8 };

    public static void TypeInfo(BinaryWriter w, ColType ct, bool nullable)
    {
        switch (ct.Kind)
        {
            case SqlKind.NVarChar: w.Write(NVarChar); w.Write((ushort)(ct.Length < 0 ? 0xFFFF : ct.Length * 2)); w.Write(TokenWriter.Collation); return;
            case SqlKind.VarBinary: w.Write(VarBinary); w.Write((ushort)(ct.Length < 0 ? 0xFFFF : ct.Length)); return;
            case SqlKind.Decimal: w.Write(DecimalN); w.Write((byte)17); w.Write(ct.Precision); w.Write(ct.Scale); return;
        }
        if (nullable)
        {
            w.Write(ct.Kind switch { SqlKind.Bit => BitN, SqlKind.Float => FltN, SqlKind.Money => MoneyN, SqlKind.DateTime => DateTimeN, _ => IntN });
            w.Write((byte)Size(ct.Kind));
        }
        else w.Write(ct.Kind switch
        {
            SqlKind.SmallInt => Int2, SqlKind.Int => Int4, SqlKind.BigInt => Int8, SqlKind.Bit => Bit,
            SqlKind.Float => Flt8, SqlKind.Money => Money, _ => DateTime4,
        });
    }

    /// <summary>Writes a stored value (long, double, string, byte[], or null) as the given type.</summary>
    public static void Value(BinaryWriter w, ColType ct, bool nullable, object v)
    {
        bool isNull = v == null || v is DBNull;
        switch (ct.Kind)
        {
            case SqlKind.NVarChar:
                {
                    if (isNull) { if (ct.Length < 0) w.Write(ulong.MaxValue); else w.Write((ushort)0xFFFF); return; }
                    var b = Encoding.Unicode.GetBytes((string)Values.Convert(v, new ColType(SqlKind.NVarChar, ct.Length)));
                    Bytes(w, b, ct.Length < 0);
                    return;
                }
            case SqlKind.VarBinary:
                if (isNull) { if (ct.Length < 0) w.Write(ulong.MaxValue); else w.Write((ushort)0xFFFF); return; }
                Bytes(w, (byte[])Values.Convert(v, ct), ct.Length < 0);
                return;
        }
        if (isNull) { w.Write((byte)0); return; }
        if (ct.Kind == SqlKind.Decimal)
        {
            // Decimals pass through double here, as do RPC decimals read below, so only about 15
            // to 17 significant digits survive. SQL Server keeps up to 38 digits exactly.
            var d = (decimal)Convert.ToDouble(Values.Convert(v, ct), CultureInfo.InvariantCulture);
            var scaled = new BigInteger(Math.Round(d * (decimal)Math.Pow(10, ct.Scale)));
            w.Write((byte)17); w.Write((byte)(scaled.Sign < 0 ? 0 : 1));
            var mag = BigInteger.Abs(scaled).ToByteArray();
            var buf = new byte[16]; Array.Copy(mag, buf, Math.Min(16, mag.Length));
            w.Write(buf);
            return;
        }
        if (nullable) w.Write((byte)Size(ct.Kind));
        object c;
        try { c = Values.Convert(v, ct); }
        catch (SqlError) { c = ct.Kind == SqlKind.DateTime ? Epoch.ToString(Values.DateFormat) : 0L; } // a stored value the type cannot hold reads as its zero
        switch (ct.Kind)
        {
            case SqlKind.SmallInt: w.Write((short)(long)c); break;
            case SqlKind.Int: w.Write((int)(long)c); break;
            case SqlKind.BigInt: w.Write((long)c); break;
            case SqlKind.Bit: w.Write((byte)(long)c); break;
            case SqlKind.Float: w.Write(Convert.ToDouble(c, CultureInfo.InvariantCulture)); break;
            case SqlKind.Money:
                {
                    long m = (long)Math.Round(Convert.ToDecimal(c, CultureInfo.InvariantCulture) * 10000m);
                    w.Write((int)(m >> 32)); w.Write((uint)m);
                    break;
                }
            case SqlKind.DateTime:
                {
                    var d = DateTime.ParseExact((string)c, Values.DateFormat, CultureInfo.InvariantCulture);
                    w.Write((int)(d.Date - Epoch).TotalDays);
                    w.Write((uint)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3));
                    break;
                }
        }
    }

    static void Bytes(BinaryWriter w, byte[] b, bool plp)
    {
        if (!plp) { w.Write((ushort)b.Length); w.Write(b); return; }
        w.Write((ulong)b.Length);
        if (b.Length > 0) { w.Write(b.Length); w.Write(b); }
        w.Write(0);
    }

    /// <summary>Reads one RPC parameter: name, status, TYPE_INFO, value; the value comes back in SQLite's storage form.</summary>
    public static (string Name, object Value) Param(BinaryReader r)
    {
        string name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2));
        r.ReadByte(); // status
        byte type = r.ReadByte();
        switch (type)
        {
            case IntN: case BitN: case FltN: case MoneyN: case DateTimeN:
                {
                    r.ReadByte(); // max length
                    int len = r.ReadByte();
                    if (len == 0) return (name, null);
                    return (name, type switch
                    {
                        FltN => len == 4 ? (double)r.ReadSingle() : r.ReadDouble(),
                        MoneyN => MoneyValue(r),
                        DateTimeN => DateValue(r),
                        BitN => (long)r.ReadByte(),
                        _ => len == 1 ? r.ReadByte() : len == 2 ? r.ReadInt16() : len == 4 ? r.ReadInt32() : r.ReadInt64(),
                    });
                }
            case DecimalN: case NumericN:
                {
                    r.ReadByte(); r.ReadByte(); byte scale = r.ReadByte();
                    int len = r.ReadByte();
                    if (len == 0) return (name, null);
                    bool positive = r.ReadByte() == 1;
                    var mag = new BigInteger(r.ReadBytes(len - 1), isUnsigned: true);
                    double d = (double)mag / Math.Pow(10, scale);
                    return (name, Values.Convert(positive ? d : -d, new ColType(SqlKind.Decimal) { Scale = scale }));
                }
            case NVarChar: case VarBinary:
                {
                    int max = r.ReadUInt16();
                    if (type == NVarChar) r.ReadBytes(5); // collation
                    byte[] b;
                    if (max == 0xFFFF) b = Plp(r);
                    else { int len = r.ReadUInt16(); b = len == 0xFFFF ? null : r.ReadBytes(len); }
                    if (b == null || type == VarBinary) return (name, b);
                    return (name, Encoding.Unicode.GetString(b));
                }
        }
        // Types not read above, such as date, datetime2 or uniqueidentifier, end the call with
        // error 8016 here, where SQL Server accepts them.
        throw new SqlError(8016, $"The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Parameter '{name}': type 0x{type:X2} is not served by this stand-in.");
    }

    static byte[] Plp(BinaryReader r)
    {
        ulong total = r.ReadUInt64();
        if (total == ulong.MaxValue) return null;
        var ms = new MemoryStream();
        for (int n; (n = r.ReadInt32()) != 0;) ms.Write(r.ReadBytes(n));
        return ms.ToArray();
    }

    static object MoneyValue(BinaryReader r)
    {
        long m = ((long)r.ReadInt32() << 32) | r.ReadUInt32();
        return Values.Convert(m / 10000.0, new ColType(SqlKind.Money));
    }

    static object DateValue(BinaryReader r)
    {
        var d = Epoch.AddDays(r.ReadInt32()).AddMilliseconds(r.ReadUInt32() / 0.3);
        return d.ToString(Values.DateFormat, CultureInfo.InvariantCulture);
    }
}
