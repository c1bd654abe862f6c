// Stand-in for Microsoft SQL Server: one client connection: PRELOGIN, LOGIN7, SQL batches and RPC sp_executesql,
// each statement carried out on the SQLite file of the current database.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed class Session : IDisposable
{
    const byte DoneToken = 0xFD, DoneProc = 0xFE, DoneInProc = 0xFF;
    readonly PacketStream io;
    readonly Catalog catalog;
    readonly IReadOnlyDictionary<string, string> logins;
    SqliteConnection db;
    Schema schema;
    string dbName, loginDb;
    bool fmtOnly, browse;
    readonly TokenWriter tw = new();
    (byte Token, ushort Status, ushort Cmd, long Count)? pending;

    public Session(Stream s, Catalog catalog, IReadOnlyDictionary<string, string> logins)
    {
        io = new PacketStream(s);
        this.catalog = catalog;
        this.logins = logins;
    }

    public void Dispose() { db?.Dispose(); }

    public void Run()
    {
        bool loggedIn = false;
        while (io.Read() is var (type, status, data))
        {
            tw.Clear(); pending = null;
            if ((status & 0x18) != 0) Reset();
            switch (type)
            {
                case PacketType.PreLogin: PreLogin(); break;
                case PacketType.Login7: if (!(loggedIn = Login(data))) return; break;
                case PacketType.Batch when loggedIn: Execute(Encoding.Unicode.GetString(data, Headers(data), data.Length - Headers(data)), null, false); break;
                case PacketType.Rpc when loggedIn: Rpc(data); break;
                case PacketType.Attention: tw.Done(DoneToken, Done.Attention, 0, 0); io.Write(PacketType.Reply, tw.ToArray()); break;
                // Any other packet type, such as a transaction manager request, ends the
                // connection, where SQL Server would act on it.
                default: return;
            }
        }
    }

    static int Headers(byte[] data) => BitConverter.ToInt32(data, 0); // ALL_HEADERS: its total length comes first

    void PreLogin()
    {
        // VERSION 11.0.3128, ENCRYPTION = not supported (everything, login included, goes in clear), INSTOPT, THREADID (empty), MARS off
        var opts = new (byte Token, byte[] Data)[] { (0, new byte[] { 11, 0, 0x0C, 0x38, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, new byte[0]), (4, new byte[] { 0 }) };
        var ms = new MemoryStream();
        int off = opts.Length * 5 + 1;
        foreach (var (token, d) in opts) { ms.Write(new[] { token, (byte)(off >> 8), (byte)off, (byte)(d.Length >> 8), (byte)d.Length }); off += d.Length; }
        ms.WriteByte(0xFF);
        foreach (var (_, d) in opts) ms.Write(d);
        io.Write(PacketType.Reply, ms.ToArray());
    }

    bool Login(byte[] d)
    {
        string Field(int at) => Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, at), BitConverter.ToUInt16(d, at + 2) * 2);
        int packetSize = BitConverter.ToInt32(d, 8);
        string user = Field(40), database = Field(68);
        var pw = new byte[BitConverter.ToUInt16(d, 46) * 2];
        Array.Copy(d, BitConverter.ToUInt16(d, 44), pw, 0, pw.Length);
        for (int i = 0; i < pw.Length; i++) { int x = pw[i] ^ 0xA5; pw[i] = (byte)(((x & 0x0F) << 4) | (x >> 4)); }
        string password = Encoding.Unicode.GetString(pw);
        if (database.Length == 0) database = "master";
        SqlError fail = null;
        if (user.Length == 0 || !logins.TryGetValue(user, out var expected) || expected != password)
            fail = new SqlError(18456, $"Login failed for user '{user}'.", 14);
        else if (catalog.FileOf(database) == null)
            fail = new SqlError(4060, $"Cannot open database \"{database}\" requested by the login. The login failed.", 11);
        if (fail != null)
        {
            Fail(fail, DoneToken);
            io.Write(PacketType.Reply, tw.ToArray());
            return false;
        }
        Use(database);
        loginDb = dbName;
        tw.EnvChange(1, dbName, "master");
        tw.EnvChange(7, TokenWriter.Collation, new byte[0]);
        tw.EnvChange(2, "us_english", "");
        if (packetSize >= 512 && packetSize <= 32767) io.PacketSize = packetSize;
        tw.EnvChange(4, io.PacketSize.ToString(), "4096");
        tw.Sized(0xAD, t => { t.W.Write((byte)1); t.W.Write(new byte[] { 0x74, 0, 0, 4 }); t.BVarChar("Microsoft SQL Server"); t.W.Write(new byte[] { 11, 0, 0x0C, 0x38 }); });
        tw.Done(DoneToken, Done.Final, 0, 0);
        io.Write(PacketType.Reply, tw.ToArray());
        return true;
    }

    void Use(string name)
    {
        var file = catalog.FileOf(name) ?? throw new SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
        db?.Dispose();
        dbName = Path.GetFileNameWithoutExtension(file);
        db = Catalog.Open(file);
        schema = new Schema(db);
    }

    /// <summary>A pooled connection taken up again: back to the login's database and default options.</summary>
    void Reset()
    {
        fmtOnly = browse = false;
        // Temporary tables, including the one SysDatabases fills, survive this reset, while SQL
        // Server's connection reset drops them.
        if (dbName != loginDb) Use(loginDb);
    }

    void Rpc(byte[] data)
    {
        var r = new BinaryReader(new MemoryStream(data, Headers(data), data.Length - Headers(data)), Encoding.Unicode);
        // Every RPC is read as sp_executesql, whatever procedure ID or name it carries, and only
        // the first RPC of a message runs; SQL Server honours each one.
        r.ReadBytes(6); // ProcID 10 (sp_executesql, the procedure SqlClient calls for a command with parameters) and option flags
        var ps = new List<(string Name, object Value)>();
        try
        {
            while (r.BaseStream.Position < r.BaseStream.Length && r.PeekChar() is not (0xFF or 0x80)) ps.Add(Wire.Param(r));
            Execute((string)ps[0].Value, ps.Skip(2).ToDictionary(p => p.Name.ToLowerInvariant(), p => p.Value), true);
        }
        catch (SqlError e) { Fail(e, DoneProc); io.Write(PacketType.Reply, tw.ToArray()); }
    }

    void Emit(byte token, ushort status, ushort cmd, long count)
    {
        Flush(true);
        pending = (token, status, cmd, count);
    }

    void Flush(bool more)
    {
        if (pending is var (t, s, c, n)) tw.Done(t, (ushort)(more ? s | Done.More : s), c, n);
        pending = null;
    }

    void Fail(SqlError e, byte doneToken)
    {
        Flush(true);
        tw.Error(e.Number, e.Class, e.Message);
        tw.Done(doneToken, Done.Error, 0, 0);
    }

    /// <summary>Runs a batch; with parameters it is the statement of sp_executesql.</summary>
    void Execute(string sql, Dictionary<string, object> ps, bool inProc)
    {
        byte done = inProc ? DoneInProc : DoneToken;
        try
        {
            // The first failing statement ends the whole batch, while SQL Server goes on with the
            // next statement after statement-level errors such as a duplicate key.
            foreach (var stmt in TSql.Split(TSql.Tokenize(sql))) Statement(stmt, ps, done);
            if (inProc)
            {
                Flush(true);
                tw.W.Write((byte)0x79); tw.W.Write(0); // RETURNSTATUS 0
                tw.Done(DoneProc, Done.Final, 0, 0);
            }
            else if (pending == null) tw.Done(DoneToken, Done.Final, 0, 0);
            else Flush(false);
        }
        catch (Exception e)
        {
            // a statement that ends where more must follow runs out of tokens
            var error = e as SqlError ?? (e is ArgumentOutOfRangeException ? new SqlError(102, "Incorrect syntax near the end of the statement.") : Map(e));
            if (error.Number == 50000) Console.Error.WriteLine(e);
            Fail(error, inProc ? DoneProc : DoneToken);
        }
        io.Write(PacketType.Reply, tw.ToArray());
    }

    static ushort Command(Token first) => first.Text.ToUpperInvariant() switch { "SELECT" => 0xC1, "INSERT" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };

    void Statement(List<Token> t, Dictionary<string, object> ps, byte done)
    {
        string Name(int i) => i < t.Count ? t[i].Text : throw new SqlError(102, "Incorrect syntax near the end of the statement.");
        var first = t[0];
        if (first.Is("SET"))
        {
            bool on = t.Count > 2 && t[^1].Is("ON");
            // Any other SET option, NOCOUNT among them, is accepted and ignored, so row counts are
            // still sent where SQL Server would leave them out.
            switch (Name(1).ToUpperInvariant())
            {
                case "FMTONLY": fmtOnly = on; break;
                case "NO_BROWSETABLE": browse = on; break;
            }
            Emit(done, 0, 0, 0);
            return;
        }
        if (fmtOnly && !first.Is("SELECT")) { Emit(done, 0, 0, 0); return; }
        if (first.Is("USE"))
        {
            string old = dbName;
            Use(Name(1));
            tw.EnvChange(1, dbName, old);
            Emit(done, 0, 0, 0);
            return;
        }
        if (t.Count > 1 && t[1].Is("DATABASE") && (first.Is("CREATE") || first.Is("ALTER")))
        {
            string name = Name(2);
            if (first.Is("CREATE")) catalog.Create(name);
            else if (catalog.FileOf(name) == null) // ALTER DATABASE: the stand-in always compares as Arabic_CI_AI does
                throw new SqlError(5011, $"User does not have permission to alter database '{name}', the database does not exist, or the database is not in a state that allows access checks.", 14);
            Emit(done, 0, 0, 0);
            return;
        }
        // BEGIN TRANSACTION, DECLARE, EXEC, IF and other statements that SQL Server runs are
        // rejected here with error 102.
        if (!(first.Is("SELECT") || first.Is("INSERT") || first.Is("UPDATE") || first.Is("DELETE") || first.Is("CREATE") || first.Is("ALTER") || first.Is("DROP")))
            throw new SqlError(102, $"Incorrect syntax near '{first.Text}'.");
        SysDatabases(t);
        var translator = new Translator(schema);
        Run(translator.Translate(t), ps, done, Command(first), translator.AggregateTypes);
    }

    /// <summary>sys.databases: the database files of the data folder, as a temporary table of this connection.</summary>
    void SysDatabases(List<Token> t)
    {
        int i = t.FindIndex(x => x.IsName && x.Text.Equals("sys", StringComparison.OrdinalIgnoreCase));
        if (i < 0 || i + 2 >= t.Count || t[i + 1].Kind != Tk.Dot || !t[i + 2].Text.Equals("databases", StringComparison.OrdinalIgnoreCase)) return;
        using var cmd = db.CreateCommand();
        // Only the name column exists, so a query on any other sys.databases column fails here,
        // unlike SQL Server.
        cmd.CommandText = "CREATE TEMP TABLE IF NOT EXISTS sys_databases (name nvarchar(128) COLLATE CI_AI); DELETE FROM temp.sys_databases";
        cmd.ExecuteNonQuery();
        cmd.CommandText = "INSERT INTO temp.sys_databases VALUES (@n)";
        foreach (var n in catalog.Names())
        {
            cmd.Parameters.Clear();
            cmd.Parameters.AddWithValue("@n", n);
            cmd.ExecuteNonQuery();
        }
        t.RemoveRange(i, 3);
        t.InsertRange(i, new[] { new Token(Tk.Word, "temp"), new Token(Tk.Dot, "."), new Token(Tk.Ident, "sys_databases") });
    }

    void Run(string sql, Dictionary<string, object> ps, byte done, ushort cmdCode, string[] aggregateTypes)
    {
        using var cmd = db.CreateCommand();
        cmd.CommandText = sql;
        if (ps != null)
            foreach (var (k, v) in ps)
                if (sql.Contains(k, StringComparison.Ordinal)) cmd.Parameters.AddWithValue(k, v ?? DBNull.Value);
        using var r = cmd.ExecuteReader();
        if (r.FieldCount == 0)
        {
            while (r.Read()) { }
            Emit(done, cmdCode == 0 ? (ushort)0 : Done.Count, cmdCode, Math.Max(r.RecordsAffected, 0));
            return;
        }
        ResultSet(r, done, aggregateTypes);
    }

    sealed class Col { public string Name, BaseTable, BaseColumn; public ColType Type; public bool Nullable, Key; }

    void ResultSet(SqliteDataReader r, byte done, string[] aggregateTypes)
    {
        int n = r.FieldCount;
        var st = r.GetSchemaTable();
        var rows = new List<object[]>();
        if (!fmtOnly)
            while (r.Read())
            {
                var row = new object[n];
                for (int i = 0; i < n; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                rows.Add(row);
            }
        var cols = new Col[n];
        for (int i = 0; i < n; i++)
        {
            var c = cols[i] = new Col { Name = r.GetName(i) };
            if (st.Rows[i]["BaseTableName"] is string bt && st.Rows[i]["BaseColumnName"] is string bc && schema.Table(bt) is { } table && table.Columns.TryGetValue(bc, out var ci))
            {
                c.BaseTable = table.Name; c.BaseColumn = ci.Name; c.Key = ci.Key;
                c.Type = ColType.Parse(ci.Type);
                c.Nullable = !ci.NotNull;
            }
            else
            {
                if (!Regex.IsMatch(c.Name, @"^[\p{L}_][\p{L}\p{N}_@#$]*$")) c.Name = ""; // an expression without alias has no name in SQL Server
                if (i < aggregateTypes.Length) c.Type = ColType.Parse(aggregateTypes[i]);
            }
            c.Type ??= Values.Infer(rows.Select(x => x[i]));
            if (c.Type == null || c.BaseTable == null || rows.Any(x => x[i] == null)) c.Nullable = true;
        }
        var w = tw.W;
        w.Write((byte)0x81); w.Write((ushort)n);
        foreach (var c in cols)
        {
            w.Write(0); // user type
            w.Write((ushort)((c.Nullable ? 0x01 : 0) | (c.BaseTable != null ? 0x08 : 0x00)));
            Wire.TypeInfo(w, c.Type, c.Nullable);
            tw.BVarChar(c.Name);
        }
        var tables = cols.Where(c => c.BaseTable != null).Select(c => c.BaseTable).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
        if (browse && tables.Count > 0)
        {
            // browse-mode key information, which SqlCommandBuilder reads to build its UPDATE and INSERT
            tw.Sized(0xA4, x => { foreach (var tb in tables) { x.W.Write((byte)1); x.UsVarChar(tb); } });
            tw.Sized(0xA5, x =>
            {
                for (int i = 0; i < n; i++)
                {
                    var c = cols[i];
                    bool renamed = c.BaseColumn != null && c.BaseColumn != c.Name;
                    x.W.Write((byte)(i + 1));
                    x.W.Write((byte)(c.BaseTable == null ? 0 : tables.FindIndex(tb => tb.Equals(c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1));
                    x.W.Write((byte)((c.BaseTable == null ? 0x04 : 0) | (c.Key ? 0x08 : 0) | (renamed ? 0x20 : 0)));
                    if (renamed) x.BVarChar(c.BaseColumn);
                }
            });
        }
        foreach (var row in rows)
        {
            w.Write((byte)0xD1);
            for (int i = 0; i < n; i++) Wire.Value(w, cols[i].Type, cols[i].Nullable, row[i]);
        }
        Emit(done, Done.Count, 0xC1, rows.Count);
    }

    /// <summary>SQLite's error, told as SQL Server tells it.</summary>
    static SqlError Map(Exception e)
    {
        string m = e.Message;
        var q = Regex.Match(m, @"^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline);
        if (q.Success) m = q.Groups[1].Value;
        var own = Regex.Match(m, @"#(\d+)#(.*)$", RegexOptions.Singleline);
        if (own.Success) return new SqlError(int.Parse(own.Groups[1].Value), own.Groups[2].Value);
        (string Pattern, Func<Match, SqlError> Make)[] map =
        {
            (@"^no such table: (?:\w+\.)?(.+)$", x => new SqlError(208, $"Invalid object name '{x.Groups[1].Value}'.")),
            (@"^no such column: (.+\..+)$", x => new SqlError(4104, $"The multi-part identifier \"{x.Groups[1].Value}\" could not be bound.")),
            (@"^(?:no such column|table \S+ has no column named) ?:? ?(.+)$", x => new SqlError(207, $"Invalid column name '{x.Groups[1].Value}'.")),
            (@"^near ""(.*)"": syntax error$", x => new SqlError(102, $"Incorrect syntax near '{x.Groups[1].Value}'.")),
            (@"^(incomplete input|.*syntax error.*)$", x => new SqlError(102, "Incorrect syntax near the end of the statement.")),
            (@"^UNIQUE constraint failed: (\w+)\.", x => new SqlError(2627, $"Violation of PRIMARY KEY constraint 'PK_{x.Groups[1].Value}'. Cannot insert duplicate key in object 'dbo.{x.Groups[1].Value}'.", 14)),
            (@"^NOT NULL constraint failed: (\w+)\.(\w+)", x => new SqlError(515, $"Cannot insert the value NULL into column '{x.Groups[2].Value}', table '{x.Groups[1].Value}'; column does not allow nulls. INSERT fails.")),
            (@"^(?:table|view|index) (\S+) already exists", x => new SqlError(2714, $"There is already an object named '{x.Groups[1].Value.Trim('"', '[', ']')}' in the database.")),
            (@"^ambiguous column name: (.+)$", x => new SqlError(209, $"Ambiguous column name '{x.Groups[1].Value}'.")),
            (@"^no such function: (.+)$", x => new SqlError(195, $"'{x.Groups[1].Value}' is not a recognized built-in function name.")),
            (@"^(?:wrong number of arguments to function|misuse of aggregate:?) (\w+)", x => new SqlError(174, $"The {x.Groups[1].Value} function requires a different number of arguments.")),
            (@"^(\d+) values for (\d+) columns$", x => new SqlError(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")),
            (@"^table \S+ has (\d+) columns but (\d+) values were supplied$", x => new SqlError(213, "Column name or number of supplied values does not match table definition.")),
            (@"^Must add values for the following parameters: (@\w+)", x => new SqlError(137, $"Must declare the scalar variable \"{x.Groups[1].Value}\".")),
        };
        // Each UNIQUE failure becomes 2627 on a constraint named PK_ plus the table, whereas SQL
        // Server gives 2601 for a unique index and names the real constraint.
        foreach (var (p, make) in map)
            if (Regex.Match(m, p, RegexOptions.Singleline) is { Success: true } x) return make(x);
        // Unmatched SQLite messages pass through under 50000, a number SQL Server keeps for
        // RAISERROR messages rather than its own errors.
        return new SqlError(50000, m);
    }
}
