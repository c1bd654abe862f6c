// Stand-in for Microsoft SQL Server: the databases (one SQLite file each), their tables, SQL Server's column types,
// and the conversions, comparisons and functions SQL Server has and SQLite lacks.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

enum SqlKind { SmallInt, Int, BigInt, Bit, Money, Float, Decimal, DateTime, NVarChar, VarBinary }

/// <summary>A SQL Server column type, parsed from the declared type name ("nvarchar(50)", "money", "numeric(9,2)").</summary>
sealed class ColType
{
    public SqlKind Kind;
    public int Length;            // characters (NVarChar) or bytes (VarBinary); -1 = max
    public byte Precision = 18, Scale;
    public ColType(SqlKind kind, int length = 0) { Kind = kind; Length = length; }
    public bool IsText => Kind == SqlKind.NVarChar;
    public bool IsInteger => Kind is SqlKind.SmallInt or SqlKind.Int or SqlKind.BigInt;

    public static ColType Parse(string decl)
    {
        if (string.IsNullOrWhiteSpace(decl)) return null;
        var m = Regex.Match(decl.Trim().ToLowerInvariant(), @"^([a-z_ ]+?)\s*(?:\(\s*(-?\d+|max)\s*(?:,\s*(\d+)\s*)?\))?$");
        if (!m.Success) return null;
        int? a = m.Groups[2].Success ? (m.Groups[2].Value == "max" ? -1 : int.Parse(m.Groups[2].Value)) : null;
        switch (m.Groups[1].Value)
        {
            case "smallint": return new ColType(SqlKind.SmallInt);
            case "int": case "integer": return new ColType(SqlKind.Int);
            case "bigint": return new ColType(SqlKind.BigInt);
            case "bit": return new ColType(SqlKind.Bit);
            case "money": return new ColType(SqlKind.Money);
            case "float": return new ColType(SqlKind.Float);
            case "decimal": case "numeric":
                // Precision and scale are not checked, so a declaration such as numeric(50,60) is
                // taken, which SQL Server rejects.
                return new ColType(SqlKind.Decimal) { Precision = (byte)(a ?? 18), Scale = (byte)(m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 0) };
            case "datetime": return new ColType(SqlKind.DateTime);
            // A missing length gives 30 here even in a column declaration, where SQL Server gives
            // 1 (30 applies only in CAST and CONVERT); a length above 4000 turns into max instead
            // of raising SQL Server's error, and varchar and nvarchar become the same Unicode
            // kind.
            case "varchar": case "nvarchar": return new ColType(SqlKind.NVarChar, a is null ? 30 : a.Value > 4000 ? -1 : a.Value);
            case "text": case "ntext": return new ColType(SqlKind.NVarChar, -1);
            // A missing length gives 30 in declarations too, where SQL Server gives 1, and a
            // length above 8000 becomes max instead of an error.
            case "varbinary": return new ColType(SqlKind.VarBinary, a is null ? 30 : a.Value > 8000 ? -1 : a.Value);
        }
        return null;
    }

    public string Name => Kind switch
    {
        SqlKind.NVarChar => "varchar", SqlKind.VarBinary => "varbinary", SqlKind.DateTime => "datetime",
        SqlKind.Decimal => "numeric", _ => Kind.ToString().ToLowerInvariant(),
    };
}

sealed class ColumnInfo { public string Name, Type; public bool NotNull, Key; public int Ordinal; }
sealed class TableInfo { public string Name; public Dictionary<string, ColumnInfo> Columns = new(StringComparer.OrdinalIgnoreCase); }

/// <summary>The tables of the database a connection is on, read back from SQLite whenever its schema has changed.</summary>
sealed class Schema
{
    readonly SqliteConnection conn;
    long version = -1;
    Dictionary<string, TableInfo> tables = new(StringComparer.OrdinalIgnoreCase);
    public Schema(SqliteConnection conn) { this.conn = conn; }

    public TableInfo Table(string name)
    {
        Refresh();
        return tables.TryGetValue(name, out var t) ? t : null;
    }

    void Refresh()
    {
        using var cmd = conn.CreateCommand();
        cmd.CommandText = "PRAGMA schema_version";
        long v = (long)cmd.ExecuteScalar();
        if (v == version) return;
        var map = new Dictionary<string, TableInfo>(StringComparer.OrdinalIgnoreCase);
        cmd.CommandText = "SELECT name FROM sqlite_master WHERE type IN ('table','view')";
        var names = new List<string>();
        using (var r = cmd.ExecuteReader()) while (r.Read()) names.Add(r.GetString(0));
        foreach (var n in names)
        {
            var t = new TableInfo { Name = n };
            cmd.CommandText = "PRAGMA table_info([" + n.Replace("]", "]]") + "])";
            using var r = cmd.ExecuteReader();
            while (r.Read())
                t.Columns[r.GetString(1)] = new ColumnInfo { Ordinal = r.GetInt32(0), Name = r.GetString(1), Type = r.GetString(2), NotNull = r.GetInt64(3) != 0, Key = r.GetInt64(5) != 0 };
            map[n] = t;
        }
        tables = map;
        version = v;
    }
}

/// <summary>The data folder: one SQLite file per database ("name.db"); master always exists.</summary>
sealed class Catalog
{
    readonly string dir;
    public Catalog(string dir)
    {
        this.dir = Path.GetFullPath(dir);
        Directory.CreateDirectory(this.dir);
        // master is created as an empty file, with none of SQL Server's system tables or views in
        // it.
        if (FileOf("master") == null) Create("master");
    }

    public IEnumerable<string> Names() => Directory.GetFiles(dir, "*.db").Select(Path.GetFileNameWithoutExtension).OrderBy(x => x, StringComparer.OrdinalIgnoreCase);

    public string FileOf(string name) => Names().Where(x => x.Equals(name, StringComparison.OrdinalIgnoreCase)).Select(x => Path.Combine(dir, x + ".db")).FirstOrDefault();

    public void Create(string name)
    {
        if (FileOf(name) != null) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
        using var c = Open(Path.Combine(dir, name + ".db"));
        using var cmd = c.CreateCommand();
        cmd.CommandText = "PRAGMA user_version = 1"; // writes the file
        cmd.ExecuteNonQuery();
    }

    public static SqliteConnection Open(string file)
    {
        var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = file, Pooling = false }.ToString());
        c.Open();
        Functions.Register(c);
        return c;
    }
}

/// <summary>SQL Server's conversions between types, as CONVERT and the implicit conversions make them.</summary>
static class Values
{
    public const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    static SqlError Failed(object v, ColType ct) => ct.Kind switch
    {
        SqlKind.DateTime => new SqlError(241, "Conversion failed when converting date and/or time from character string."),
        SqlKind.Decimal or SqlKind.Money or SqlKind.Float => new SqlError(8114, $"Error converting data type varchar to {ct.Name}."),
        _ => new SqlError(245, $"Conversion failed when converting the varchar value '{v}' to data type {ct.Name}."),
    };

    /// <summary>Converts a stored value (long, double, string, byte[] or null) to the storage form of the given SQL Server type.</summary>
    public static object Convert(object v, ColType ct)
    {
        if (v == null || v is DBNull) return null;
        if (v is bool b) v = b ? 1L : 0L;
        if (v is decimal m) v = (double)m;
        if (v is int or short or byte) v = System.Convert.ToInt64(v);
        if (v is DateTime dt) v = dt.ToString(DateFormat, Inv);
        string s = v as string;
        switch (ct.Kind)
        {
            case SqlKind.SmallInt: case SqlKind.Int: case SqlKind.BigInt:
                {
                    long n;
                    if (v is long l) n = l;
                    else if (v is double d) n = (long)Math.Truncate(d);
                    else if (s != null && s.Trim().Length == 0) n = 0;
                    else if (s == null || !long.TryParse(s.Trim(), NumberStyles.AllowLeadingSign, Inv, out n)) throw Failed(v, ct);
                    var (lo, hi) = ct.Kind switch { SqlKind.SmallInt => (-32768L, 32767L), SqlKind.Int => (int.MinValue, (long)int.MaxValue), _ => (long.MinValue, long.MaxValue) };
                    if (n < lo || n > hi) throw new SqlError(8115, $"Arithmetic overflow error converting expression to data type {ct.Name}.");
                    return n;
                }
            case SqlKind.Bit:
                if (v is long bl) return bl != 0 ? 1L : 0L;
                if (v is double bd) return bd != 0 ? 1L : 0L;
                if (s == null) throw Failed(v, ct);
                s = s.Trim();
                if (s.Equals("true", StringComparison.OrdinalIgnoreCase)) return 1L;
                if (s.Equals("false", StringComparison.OrdinalIgnoreCase) || s.Length == 0) return 0L;
                if (double.TryParse(s, NumberStyles.Float, Inv, out var bn)) return bn != 0 ? 1L : 0L;
                throw Failed(v, ct);
            case SqlKind.Money: case SqlKind.Float: case SqlKind.Decimal:
                {
                    double d;
                    // Precision is never checked in this case or below, so a value too large for
                    // numeric(p,s) or money is returned, where SQL Server raises arithmetic
                    // overflow 8115.
                    if (v is long l) return l;
                    if (v is double dd) d = dd;
                    else if (s != null && s.Trim().Length == 0 && ct.Kind != SqlKind.Decimal) d = 0;
                    else if (s == null || !double.TryParse(s.Trim(), NumberStyles.Float, Inv, out d)) throw Failed(v, ct);
                    if (ct.Kind != SqlKind.Float) d = Math.Round(d, ct.Kind == SqlKind.Money ? 4 : ct.Scale, MidpointRounding.AwayFromZero);
                    return d == Math.Floor(d) && Math.Abs(d) < 1e15 ? (object)(long)d : d;
                }
            case SqlKind.DateTime:
                if (v is long or double) return new DateTime(1900, 1, 1).AddDays(System.Convert.ToDouble(v)).ToString(DateFormat, Inv);
                if (s == null) throw Failed(v, ct);
                return ParseDate(s).ToString(DateFormat, Inv);
            case SqlKind.NVarChar:
                {
                    string r = v switch { double d => d.ToString(Inv), byte[] bytes => Encoding.UTF8.GetString(bytes), _ => System.Convert.ToString(v, Inv) };
                    return ct.Length > 0 && r.Length > ct.Length ? r.Substring(0, ct.Length) : r;
                }
            default:
                return v is byte[] ? v : Encoding.UTF8.GetBytes(System.Convert.ToString(v, Inv));
        }
    }

    static readonly string[] DateFormats = { DateFormat, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff",
        "M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "yyyy/M/d", "yyyy/M/d H:mm:ss", "yyyy-M-d H:m:s", "yyyy-M-d", "H:mm:ss", "H:mm" };

    public static DateTime ParseDate(string s)
    {
        s = s.Trim();
        if (s.Length == 0) return new DateTime(1900, 1, 1);
        if (DateTime.TryParseExact(s, DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces | DateTimeStyles.NoCurrentDateDefault, out var d)) return d.Year == 1 ? new DateTime(1900, 1, 1).Add(d.TimeOfDay) : d;
        // No range check follows, so a date before 1753, outside SQL Server's datetime range and
        // an error there, is accepted.
        if (DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
        throw Failed(s, new ColType(SqlKind.DateTime));
    }

    /// <summary>The type of a computed column, from the values it holds.</summary>
    public static ColType Infer(IEnumerable<object> values)
    {
        bool any = false, real = false, text = false, bin = false, big = false; int len = 1;
        foreach (var v in values)
        {
            switch (v)
            {
                case long l: any = true; if (l < int.MinValue || l > int.MaxValue) big = true; break;
                case double: any = true; real = true; break;
                case string s: text = true; len = Math.Max(len, s.Length); break;
                case byte[] b: bin = true; len = Math.Max(len, b.Length); break;
            }
        }
        if (text) return new ColType(SqlKind.NVarChar, len > 4000 ? -1 : 4000);
        if (bin) return new ColType(SqlKind.VarBinary, len > 8000 ? -1 : 8000);
        if (real) return new ColType(SqlKind.Float);
        return new ColType(any && big ? SqlKind.BigInt : SqlKind.Int);
    }
}

/// <summary>What SQLite is given so that it compares, matches and computes as SQL Server does.</summary>
static class Functions
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    /// <summary>Case- and accent-insensitive form of a text (as Arabic_CI_AI compares: hamza/madda forms of alef and harakat are accents); trailing blanks do not count.</summary>
    public static string Fold(string s)
    {
        var sb = new StringBuilder(s.Length);
        // Full-width and half-width forms are not folded together, though Arabic_CI_AI, being
        // width-insensitive, treats them as equal.
        foreach (var ch in s.TrimEnd(' ').Normalize(NormalizationForm.FormD))
            if (CharUnicodeInfo.GetUnicodeCategory(ch) != UnicodeCategory.NonSpacingMark && ch != '\u0640') sb.Append(char.ToLowerInvariant(ch));
        return sb.ToString();
    }

    static readonly ConcurrentDictionary<(string, string), Regex> Patterns = new();

    public static bool Like(string value, string pattern, string escape)
    {
        var re = Patterns.GetOrAdd((pattern, escape), k =>
        {
            var sb = new StringBuilder("^");
            string p = Fold(k.Item1);
            for (int i = 0; i < p.Length; i++)
            {
                char c = p[i];
                if (k.Item2 != null && k.Item2.Length > 0 && c == char.ToLowerInvariant(k.Item2[0]) && i + 1 < p.Length) { sb.Append(Regex.Escape(p[++i].ToString())); continue; }
                if (c == '%') sb.Append(".*");
                else if (c == '_') sb.Append('.');
                else if (c == '[' && p.IndexOf(']', i + 1) > i + 1)
                {
                    int e = p.IndexOf(']', i + 1);
                    string set = p.Substring(i + 1, e - i - 1);
                    sb.Append('[').Append(set.StartsWith('^') ? "^" + set.Substring(1).Replace("\\", "\\\\") : set.Replace("\\", "\\\\")).Append(']');
                    i = e;
                }
                else sb.Append(Regex.Escape(c.ToString()));
            }
            return new Regex(sb.Append('$').ToString(), RegexOptions.Singleline | RegexOptions.CultureInvariant);
        });
        return re.IsMatch(Fold(value));
    }

    static bool Null(object v) => v == null || v is DBNull;
    static string Str(object v) => v switch { double d => d.ToString(Inv), byte[] b => Encoding.UTF8.GetString(b), _ => System.Convert.ToString(v, Inv) };

    /// <summary>'+': concatenation when both sides are text, else addition with the text converted to a number (or SQL Server's conversion error).</summary>
    public static object Add(object a, object b)
    {
        if (Null(a) || Null(b)) return DBNull.Value;
        if (a is string sa && b is string sb) return sa + sb;
        object Num(object v, object other) => v is string s
            ? Values.Convert(s, new ColType(other is double ? SqlKind.Float : SqlKind.Int))
            : v;
        a = Num(a, b); b = Num(b, a);
        // Sums are held as 64-bit, so two int values whose sum passes int's range come back as a
        // larger number, where SQL Server raises overflow 8115.
        if (a is long la && b is long lb) return checked(la + lb);
        return System.Convert.ToDouble(a, Inv) + System.Convert.ToDouble(b, Inv);
    }

    public static object Divide(object a, object b)
    {
        if (Null(a) || Null(b)) return DBNull.Value;
        if (a is string) a = Values.Convert(a, new ColType(b is double ? SqlKind.Float : SqlKind.Int));
        if (b is string) b = Values.Convert(b, new ColType(a is double ? SqlKind.Float : SqlKind.Int));
        if (System.Convert.ToDouble(b, Inv) == 0) throw new SqlError(8134, "Divide by zero error encountered.");
        if (a is long la && b is long lb) return la / lb;
        return System.Convert.ToDouble(a, Inv) / System.Convert.ToDouble(b, Inv);
    }

    public static object ConvertTo(string type, object v)
    {
        var ct = ColType.Parse(type) ?? throw new SqlError(243, $"Type {type} is not a defined system type.");
        return Values.Convert(v, ct) ?? DBNull.Value;
    }

    public static void Register(SqliteConnection c)
    {
        // Text orders by code point of the folded form, whereas SQL Server's collation orders
        // linguistically, so sorted text can come out in another order.
        c.CreateCollation("CI_AI", (x, y) => string.CompareOrdinal(Fold(x), Fold(y)));
        c.CreateFunction("like", (object p, object v) => Null(p) || Null(v) ? (object)DBNull.Value : Like(Str(v), Str(p), null) ? 1L : 0L, true);
        c.CreateFunction("like", (object p, object v, object e) => Null(p) || Null(v) ? (object)DBNull.Value : Like(Str(v), Str(p), Null(e) ? null : Str(e)) ? 1L : 0L, true);
        c.CreateFunction("tsql_add", (object a, object b) => Wrap(() => Add(a, b)), true);
        c.CreateFunction("tsql_div", (object a, object b) => Wrap(() => Divide(a, b)), true);
        c.CreateFunction("tsql_convert", (string t, object v) => Wrap(() => ConvertTo(t, v)), true);
        c.CreateFunction("tsql_convert", (string t, object v, object style) => Wrap(() => ConvertTo(t, v)), true); // the style of the dates the Dal writes changes nothing
        c.CreateFunction("tsql_cast", (object v, string t) => Wrap(() => ConvertTo(t, v)), true);
        // A negative length gives an empty string through Right, where SQL Server raises an
        // invalid length error.
        c.CreateFunction("tsql_right", (object s, object n) => Null(s) || Null(n) ? (object)DBNull.Value : Right(Str(s), System.Convert.ToInt32(n)), true);
    }

    static string Right(string s, int n) => n >= s.Length ? s : s.Substring(s.Length - Math.Max(n, 0));

    /// <summary>SQLite turns a function's exception into its own error text; the error number rides along in it.</summary>
    static object Wrap(Func<object> f)
    {
        try { return f() ?? DBNull.Value; }
        catch (SqlError e) { throw new InvalidOperationException("#" + e.Number + "#" + e.Message); }
        catch (OverflowException) { throw new InvalidOperationException("#8115#Arithmetic overflow error converting expression to data type int."); }
    }
}
