// Stand-in for Microsoft SQL Server: splits a T-SQL batch into statements and rewrites each into SQLite's dialect,
// keeping SQL Server's meaning where the callers rely on it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SqlServerStandIn;

enum Tk { Word, Ident, Str, Num, Bin, Param, Op, LParen, RParen, Comma, Dot, Semi, Bad }

sealed class Token
{
    public Tk Kind;
    public string Text; // the name (unquoted) for Word/Ident/Param, the value for Str, the spelling otherwise
    public Token(Tk kind, string text) { Kind = kind; Text = text; }
    public bool Is(string word) => (Kind == Tk.Word) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
    public bool IsOp(string op) => Kind == Tk.Op && Text == op;
    public bool IsName => Kind == Tk.Word || Kind == Tk.Ident;
    public override string ToString() => Text;
}

/// <summary>An error SQL Server would raise: its number and message go back to the client as an ERROR token.</summary>
sealed class SqlError : Exception
{
    public int Number;
    public byte Class;
    public SqlError(int number, string message, byte cls = 16) : base(message) { Number = number; Class = cls; }
}

static class TSql
{
    static readonly HashSet<string> StatementStarts = new(StringComparer.OrdinalIgnoreCase)
    { "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "CREATE", "ALTER", "DROP", "USE" };

    // Words that are no names: they end an arithmetic run when '+' chains are rewritten, and a '(' after them is no call.
    public static readonly HashSet<string> Keywords = new(StringComparer.OrdinalIgnoreCase)
    { "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "ON", "JOIN", "INNER", "LEFT", "RIGHT", "FULL", "OUTER", "CROSS", "GROUP", "ORDER", "BY", "HAVING",
      "CASE", "WHEN", "THEN", "ELSE", "END", "IN", "IS", "NULL", "LIKE", "BETWEEN", "ESCAPE", "EXISTS", "SET", "VALUES", "INTO", "DISTINCT", "TOP", "UNION", "ALL",
      "ASC", "DESC", "UPDATE", "DELETE", "INSERT", "LIMIT" };

    public static List<Token> Tokenize(string sql)
    {
        var list = new List<Token>();
        int i = 0, n = sql.Length;
        while (i < n)
        {
            char c = sql[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && sql[i + 1] == '-') { while (i < n && sql[i] != '\n') i++; continue; }
            if (c == '/' && i + 1 < n && sql[i + 1] == '*')
            {
                int e = sql.IndexOf("*/", i + 2, StringComparison.Ordinal);
                i = e < 0 ? n : e + 2; continue;
            }
            // The N prefix is dropped, so N'..' and '..' give the same Str token. In SQL Server
            // the first is nvarchar and the second is varchar in the code page of its collation.
            if ((c == 'N' || c == 'n') && i + 1 < n && sql[i + 1] == '\'') { i++; c = '\''; }
            if (c == '\'' || c == '[' || c == '"')
            {
                char close = c == '[' ? ']' : c;
                var sb = new StringBuilder();
                int j = i + 1;
                for (; ; j++)
                {
                    if (j >= n) throw new SqlError(105, $"Unclosed quotation mark after the character string '{sb}'.");
                    if (sql[j] == close) { if (j + 1 < n && sql[j + 1] == close) { sb.Append(close); j++; } else break; }
                    else sb.Append(sql[j]);
                }
                // A double-quoted name always becomes an identifier here, as in SQL Server with
                // QUOTED_IDENTIFIER ON. With that option OFF, SQL Server reads it as a string
                // literal.
                list.Add(new Token(c == '\'' ? Tk.Str : Tk.Ident, sb.ToString()));
                i = j + 1; continue;
            }
            if (c == '0' && i + 1 < n && (sql[i + 1] == 'x' || sql[i + 1] == 'X'))
            {
                int j = i + 2; while (j < n && Uri.IsHexDigit(sql[j])) j++;
                list.Add(new Token(Tk.Bin, sql.Substring(i + 2, j - i - 2))); i = j; continue;
            }
            if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
            {
                int j = i; while (j < n && (char.IsDigit(sql[j]) || sql[j] == '.')) j++;
                if (j < n && (sql[j] == 'e' || sql[j] == 'E') && j + 1 < n && (char.IsDigit(sql[j + 1]) || ((sql[j + 1] == '-' || sql[j + 1] == '+') && j + 2 < n && char.IsDigit(sql[j + 2]))))
                { j += 2; while (j < n && char.IsDigit(sql[j])) j++; }
                list.Add(new Token(Tk.Num, sql.Substring(i, j - i))); i = j; continue;
            }
            if (char.IsLetter(c) || c == '_' || c == '@' || c == '#')
            {
                int j = i + 1; while (j < n && (char.IsLetterOrDigit(sql[j]) || sql[j] == '_' || sql[j] == '@' || sql[j] == '#' || sql[j] == '$')) j++;
                string w = sql.Substring(i, j - i);
                // Any word starting with '@' becomes a Param, so system functions such as
                // @@ROWCOUNT are rendered as lower-cased parameters instead of being evaluated as
                // SQL Server does.
                list.Add(c == '@' ? new Token(Tk.Param, w) : new Token(Tk.Word, w)); i = j; continue;
            }
            switch (c)
            {
                case '(': list.Add(new Token(Tk.LParen, "(")); i++; continue;
                case ')': list.Add(new Token(Tk.RParen, ")")); i++; continue;
                case ',': list.Add(new Token(Tk.Comma, ",")); i++; continue;
                case '.': list.Add(new Token(Tk.Dot, ".")); i++; continue;
                case ';': list.Add(new Token(Tk.Semi, ";")); i++; continue;
            }
            string two = i + 1 < n ? sql.Substring(i, 2) : "";
            if (two == "<>" || two == "!=" || two == "<=" || two == ">=" || two == "!<" || two == "!>")
            { list.Add(new Token(Tk.Op, two == "!<" ? ">=" : two == "!>" ? "<=" : two)); i += 2; continue; }
            if ("+-*/%=<>&|^~".IndexOf(c) >= 0) { list.Add(new Token(Tk.Op, c.ToString())); i++; continue; }
            // Characters not handled above become Bad tokens, which Translate rejects with error
            // 102. This includes the '$' that starts a money constant, which SQL Server accepts.
            list.Add(new Token(Tk.Bad, c.ToString())); i++;
        }
        return list;
    }

    /// <summary>Splits a batch into statements: at ';' and, as SQL Server does, where a new statement's first word stands.</summary>
    public static List<List<Token>> Split(List<Token> tokens)
    {
        var result = new List<List<Token>>();
        var cur = new List<Token>();
        int depth = 0;
        bool sawSet = false, sawValues = false, sawSelect = false;
        foreach (var t in tokens)
        {
            if (t.Kind == Tk.LParen) depth++;
            else if (t.Kind == Tk.RParen) depth--;
            if (depth == 0 && t.Kind == Tk.Semi)
            {
                if (cur.Count > 0) result.Add(cur);
                cur = new List<Token>(); sawSet = sawValues = sawSelect = false; continue;
            }
            if (depth == 0 && cur.Count > 0 && t.Kind == Tk.Word && StatementStarts.Contains(t.Text) && !Continues(cur, t, sawSet, sawValues, sawSelect))
            {
                result.Add(cur);
                cur = new List<Token>(); sawSet = sawValues = sawSelect = false;
            }
            if (depth == 0 && t.Is("SET")) sawSet = true;
            if (depth == 0 && t.Is("VALUES")) sawValues = true;
            if (depth == 0 && t.Is("SELECT")) sawSelect = true;
            cur.Add(t);
        }
        if (cur.Count > 0) result.Add(cur);
        return result;
    }

    static bool Continues(List<Token> cur, Token t, bool sawSet, bool sawValues, bool sawSelect)
    {
        var first = cur[0];
        var prev = cur[cur.Count - 1];
        // Only UNION and ALL let a SELECT continue the statement. A SELECT after EXCEPT or
        // INTERSECT, or after AS in CREATE VIEW ... AS SELECT, starts a new statement here, while
        // SQL Server keeps each of these as one statement.
        if (t.Is("SELECT")) return prev.Is("UNION") || prev.Is("ALL") || (first.Is("INSERT") && !sawValues && !sawSelect);
        return t.Is("SET") && first.Is("UPDATE") && !sawSet;
    }

    public static string Render(IEnumerable<Token> tokens)
    {
        var sb = new StringBuilder();
        Token prev = null;
        foreach (var t in tokens)
        {
            bool glue = prev != null && (t.Kind == Tk.Dot || prev.Kind == Tk.Dot || t.Kind == Tk.RParen || t.Kind == Tk.Comma || prev.Kind == Tk.LParen
                || (t.Kind == Tk.LParen && prev.Kind == Tk.Word && !Keywords.Contains(prev.Text)));
            if (prev != null && !glue) sb.Append(' ');
            sb.Append(t.Kind switch
            {
                Tk.Ident => "[" + t.Text + "]",
                Tk.Str => "'" + t.Text.Replace("'", "''") + "'",
                Tk.Bin => "X'" + (t.Text.Length % 2 == 1 ? "0" : "") + t.Text + "'",
                Tk.Param => t.Text.ToLowerInvariant(), // SQL Server's parameter names ignore case, SQLite's do not
                _ => t.Text,
            });
            prev = t;
        }
        return sb.ToString();
    }

    /// <summary>Index of the ')' closing the '(' at i, or of the END closing the CASE at i.</summary>
    public static int Close(List<Token> t, int i)
    {
        int depth = 0;
        for (int j = i; j < t.Count; j++)
        {
            if (t[j].Kind == Tk.LParen || t[j].Is("CASE")) depth++;
            else if ((t[j].Kind == Tk.RParen || t[j].Is("END")) && --depth == 0) return j;
        }
        throw new SqlError(102, "Incorrect syntax near '('.");
    }

    /// <summary>Index of the first word w at the top level from 'from' on, or -1.</summary>
    public static int Find(List<Token> t, string w, int from = 0)
    {
        int depth = 0;
        for (int j = from; j < t.Count; j++)
        {
            if (t[j].Kind == Tk.LParen) depth++;
            else if (t[j].Kind == Tk.RParen) depth--;
            else if (depth == 0 && t[j].Is(w)) return j;
        }
        return -1;
    }

    /// <summary>Splits t[from..to) at top-level commas.</summary>
    public static List<List<Token>> Items(List<Token> t, int from, int to)
    {
        var items = new List<List<Token>> { new() };
        int depth = 0;
        for (int j = from; j < to; j++)
        {
            if (t[j].Kind == Tk.LParen) depth++;
            else if (t[j].Kind == Tk.RParen) depth--;
            if (depth == 0 && t[j].Kind == Tk.Comma) { items.Add(new List<Token>()); continue; }
            items[^1].Add(t[j]);
        }
        return items;
    }
}

/// <summary>Rewrites one T-SQL statement (SELECT, INSERT, UPDATE, DELETE, CREATE TABLE/INDEX, DROP TABLE) into SQLite.</summary>
sealed class Translator
{
    readonly Schema schema;
    List<Token> t;
    public Translator(Schema schema) { this.schema = schema; }

    /// <summary>Per select-list item, the type SQL Server gives a MAX/MIN/SUM of a column (the column's) or a CAST/CONVERT (the target type), or null.</summary>
    public string[] AggregateTypes = new string[0];

    static Token W(string s) => new(Tk.Word, s);

    public string Translate(List<Token> tokens)
    {
        t = new List<Token>(tokens);
        foreach (var bad in t.Where(x => x.Kind == Tk.Bad)) throw new SqlError(102, $"Incorrect syntax near '{bad.Text}'.");
        var first = t[0];
        if (first.Is("CREATE") || first.Is("ALTER") || first.Is("DROP")) return Ddl();
        if (first.Is("SELECT")) Aggregates();
        Common();
        if (first.Is("INSERT")) Insert();
        else if (first.Is("UPDATE")) Update();
        else if (first.Is("DELETE")) Delete();
        return TSql.Render(t);
    }

    void Aggregates()
    {
        int from = TSql.Find(t, "FROM");
        if (from < 2) return;
        var tables = Tables();
        int start = t[1].Is("DISTINCT") ? 2 : 1;
        if (t[start].Is("TOP")) start += t[start + 1].Kind == Tk.LParen ? TSql.Close(t, start + 1) - start + 1 : 2;
        var items = TSql.Items(t, start, from);
        if (items.Any(x => x.Any(y => y.IsOp("*")) && !x.Any(y => y.Kind == Tk.LParen))) return;
        AggregateTypes = items.Select(x =>
        {
            if (x.Count > 3 && x[1].Kind == Tk.LParen && (x[0].Is("CAST") || x[0].Is("CONVERT")))
            {
                int end = TSql.Close(x, 1), a = x[0].Is("CAST") ? TSql.Find(x, "AS", 2) : 1;
                int stop = x[0].Is("CAST") ? end : x.FindIndex(2, y => y.Kind == Tk.Comma);
                return a < 0 || stop < 0 ? null : TSql.Render(x.GetRange(a + 1, stop - a - 1));
            }
            if (x.Count < 4 || !(x[0].Is("MAX") || x[0].Is("MIN") || x[0].Is("SUM")) || x[1].Kind != Tk.LParen) return null;
            int close = TSql.Close(x, 1);
            var col = x[close - 1];
            if (!col.IsName || !(close == 3 || close == 5 && x[3].Kind == Tk.Dot)) return null;
            var type = ColumnType(tables, col.Text);
            return x[0].Is("SUM") && ColType.Parse(type) is { IsInteger: true } ? "int" : type;
        }).ToArray();
    }

    /// <summary>The rewrites every statement gets: function names, CONVERT/CAST, TOP, '+', and literals compared with typed columns.</summary>
    void Common()
    {
        for (int i = 0; i < t.Count; i++)
        {
            var x = t[i];
            if (x.Kind == Tk.Word && i + 1 < t.Count && t[i + 1].Kind == Tk.LParen)
            {
                switch (x.Text.ToUpperInvariant())
                {
                    // IFNULL returns whichever argument is not null unchanged. SQL Server's ISNULL
                    // gives the type of its first argument and converts the replacement to it,
                    // which can truncate it.
                    case "ISNULL": t[i] = W("IFNULL"); break;
                    case "RIGHT": t[i] = W("tsql_right"); break;
                    case "CONVERT":
                        {
                            int close = TSql.Close(t, i + 1), comma = i + 2;
                            while (comma < close && t[comma].Kind != Tk.Comma) comma++;
                            if (comma >= close) throw new SqlError(102, "Incorrect syntax near ')'.");
                            var type = TSql.Render(t.GetRange(i + 2, comma - i - 2));
                            t.RemoveRange(i, comma - i);
                            t.InsertRange(i, new[] { W("tsql_convert"), new Token(Tk.LParen, "("), new Token(Tk.Str, type) });
                            break;
                        }
                    case "CAST":
                        {
                            int close = TSql.Close(t, i + 1), a = TSql.Find(t, "AS", i + 2);
                            if (a < 0 || a > close) throw new SqlError(1035, "Incorrect syntax near 'CAST', expected 'AS'.");
                            var type = TSql.Render(t.GetRange(a + 1, close - a - 1));
                            t.RemoveRange(a, close - a);
                            t.InsertRange(a, new[] { new Token(Tk.Comma, ","), new Token(Tk.Str, type) });
                            t[i] = W("tsql_cast");
                            break;
                        }
                }
            }
            // TOP n becomes LIMIT n at the end of the current level, and PERCENT and WITH TIES get
            // no handling. So TOP 10 PERCENT is read as a row count of 10, unlike in SQL Server.
            if (x.Is("TOP") && i > 0 && (t[i - 1].Is("SELECT") || t[i - 1].Is("DISTINCT")))
            {
                int end = i + 2;
                List<Token> count;
                if (t[i + 1].Kind == Tk.LParen) { end = TSql.Close(t, i + 1) + 1; count = t.GetRange(i + 1, end - i - 1); }
                else count = new List<Token> { t[i + 1] };
                t.RemoveRange(i, end - i);
                int stop = EndOfLevel(i);
                t.Insert(stop, W("LIMIT"));
                t.InsertRange(stop + 1, count);
                i--; continue;
            }
        }
        Plus(0, t.Count);
        Coerce();
    }

    int EndOfLevel(int i)
    {
        int depth = 0;
        for (int j = i; j < t.Count; j++)
        {
            if (t[j].Kind == Tk.LParen) depth++;
            else if (t[j].Kind == Tk.RParen && --depth < 0) return j;
            else if (depth == 0 && t[j].Is("UNION")) return j;
        }
        return t.Count;
    }

    static bool Operand(Token x) => x.Kind is Tk.Ident or Tk.Str or Tk.Num or Tk.Bin or Tk.Param or Tk.Dot or Tk.LParen
        || (x.Kind == Tk.Word && !Keywords(x)) || x.Is("CASE") || (x.Kind == Tk.Op && "+-*/%".Contains(x.Text));
    static bool Keywords(Token x) => x.Kind == Tk.Word && TSql.Keywords.Contains(x.Text);

    /// <summary>Rewrites a + b as tsql_add(a, b) (string concatenation or addition, decided on the values as SQL Server decides on the types), level by level.</summary>
    void Plus(int from, int to)
    {
        int i = from;
        while (i < to)
        {
            if (!Operand(t[i]) || t[i].Kind == Tk.Op && t[i].Text != "-") { i++; continue; }
            // a run of operands and arithmetic operators at this level
            int j = i;
            var cuts = new List<int>(); // indexes of binary '+'/'-' at this level
            while (j < to && Operand(t[j]))
            {
                if (t[j].Kind == Tk.LParen || t[j].Is("CASE")) { j = TSql.Close(t, j) + 1; continue; }
                if (t[j].Kind == Tk.Op && (t[j].Text == "+" || t[j].Text == "-") && j > i && !(t[j - 1].Kind == Tk.Op)) cuts.Add(j);
                j++;
            }
            // inner levels first
            for (int k = i; k < j; k++)
                if (t[k].Kind == Tk.LParen || t[k].Is("CASE")) { int c = TSql.Close(t, k); int before = t.Count; Plus(k + 1, c); int grew = t.Count - before; j += grew; to += grew; k = c + grew; for (int q = 0; q < cuts.Count; q++) if (cuts[q] > k - grew) cuts[q] += grew; }
            var terms = new List<List<Token>>(); var ops = new List<string>();
            int s = i;
            foreach (var c in cuts) { terms.Add(t.GetRange(s, c - s)); ops.Add(t[c].Text); s = c + 1; }
            terms.Add(t.GetRange(s, j - s));
            bool divides = false;
            for (int k = 0; k < terms.Count; k++) if (Divide(terms[k]) is { } d) { terms[k] = d; divides = true; }
            if (divides || ops.Contains("+"))
            {
                var acc = terms[0];
                for (int k = 0; k < ops.Count; k++)
                    acc = ops[k] == "+" ? Call("tsql_add", acc, terms[k + 1]) : acc.Append(new Token(Tk.Op, "-")).Concat(terms[k + 1]).ToList();
                t.RemoveRange(i, j - i);
                t.InsertRange(i, acc);
                to += acc.Count - (j - i);
                j = i + acc.Count;
            }
            i = j + (j == i ? 1 : 0);
        }
    }

    static List<Token> Call(string f, List<Token> a, List<Token> b)
    {
        var r = new List<Token> { W(f), new Token(Tk.LParen, "(") };
        r.AddRange(a); r.Add(new Token(Tk.Comma, ",")); r.AddRange(b); r.Add(new Token(Tk.RParen, ")"));
        return r;
    }

    /// <summary>a / b as tsql_div(a, b): SQL Server refuses a division by zero where SQLite gives NULL.</summary>
    static List<Token> Divide(List<Token> term)
    {
        var factors = new List<List<Token>> { new() }; var ops = new List<string>();
        for (int k = 0; k < term.Count; k++)
        {
            if (term[k].Kind == Tk.LParen || term[k].Is("CASE")) { int c = TSql.Close(term, k); factors[^1].AddRange(term.GetRange(k, c - k + 1)); k = c; continue; }
            if (term[k].Kind == Tk.Op && term[k].Text is "*" or "/" or "%" && factors[^1].Count > 0) { ops.Add(term[k].Text); factors.Add(new List<Token>()); continue; }
            factors[^1].Add(term[k]);
        }
        if (!ops.Contains("/") || factors.Any(f => f.Count == 0)) return null;
        var acc = factors[0];
        for (int k = 0; k < ops.Count; k++)
            acc = ops[k] == "/" ? Call("tsql_div", acc, factors[k + 1]) : acc.Append(new Token(Tk.Op, ops[k])).Concat(factors[k + 1]).ToList();
        return acc;
    }

    /// <summary>A string literal compared with or assigned to a typed column becomes a value of that type, as SQL Server converts it (or refuses to).</summary>
    void Coerce()
    {
        var tables = Tables();
        for (int i = 0; i < t.Count; i++)
        {
            if (t[i].Kind != Tk.Op || !(t[i].Text is "=" or "<>" or "!=" or "<" or ">" or "<=" or ">=")) continue;
            if (i + 1 < t.Count && t[i + 1].Kind == Tk.Str && i > 0 && t[i - 1].IsName)
                t[i + 1] = Literal(t[i + 1], ColumnType(tables, t[i - 1].Text));
            else if (i > 0 && t[i - 1].Kind == Tk.Str && i + 1 < t.Count && t[i + 1].IsName && !(i + 2 < t.Count && t[i + 2].Kind == Tk.Dot))
                t[i - 1] = Literal(t[i - 1], ColumnType(tables, t[i + 1].Text));
        }
    }

    List<TableInfo> Tables() => t.Where(x => x.IsName).Select(x => schema.Table(x.Text)).Where(x => x != null).Distinct().ToList();

    static string ColumnType(List<TableInfo> tables, string column)
    {
        // A column is looked up in the first table, in order of appearance, that has it, with no
        // regard to aliases or qualifiers. SQL Server binds the name through its qualifier and
        // raises error 209 when it is ambiguous.
        foreach (var tb in tables) if (tb.Columns.TryGetValue(column, out var c)) return c.Type;
        return null;
    }

    static Token Literal(Token lit, string type)
    {
        if (type == null) return lit;
        var ct = ColType.Parse(type);
        if (ct.IsText || ct.Kind == SqlKind.VarBinary) return lit;
        object v = Values.Convert(lit.Text, ct);
        return v switch
        {
            null => W("NULL"),
            string s => new Token(Tk.Str, s),
            double d => new Token(Tk.Num, d.ToString("R", CultureInfo.InvariantCulture)),
            _ => new Token(Tk.Num, Convert.ToString(v, CultureInfo.InvariantCulture)),
        };
    }

    void Insert()
    {
        if (!t[1].Is("INTO")) t.Insert(1, W("INTO"));
        int v = TSql.Find(t, "VALUES");
        if (v < 0 || t.Count <= 2) return;
        var table = schema.Table(t[2].Text);
        if (table == null) return;
        List<string> cols;
        if (t[3].Kind == Tk.LParen) cols = TSql.Items(t, 4, TSql.Close(t, 3)).Select(x => x.Count > 0 ? x[^1].Text : "").ToList();
        else cols = table.Columns.Values.OrderBy(c => c.Ordinal).Select(c => c.Name).ToList();
        for (int p = v + 1; p < t.Count && t[p].Kind == Tk.LParen; )
        {
            int close = TSql.Close(t, p), k = 0, depth = 0;
            for (int q = p + 1; q < close; q++)
            {
                if (t[q].Kind == Tk.LParen) depth++;
                else if (t[q].Kind == Tk.RParen) depth--;
                else if (depth == 0 && t[q].Kind == Tk.Comma) k++;
                else if (depth == 0 && t[q].Kind == Tk.Str && k < cols.Count && table.Columns.TryGetValue(cols[k], out var c)
                    && (q == p + 1 || t[q - 1].Kind == Tk.Comma) && (q + 1 == close || t[q + 1].Kind == Tk.Comma))
                    t[q] = Literal(t[q], c.Type);
            }
            p = close + 1;
            if (p < t.Count && t[p].Kind == Tk.Comma) p++;
        }
    }

    /// <summary>UPDATE: SET targets lose their table prefix; UPDATE T SET .. FROM T JOIN .. WHERE .. becomes UPDATE table SET .. WHERE rowid IN (SELECT T.rowid FROM ..).</summary>
    void Update()
    {
        int set = TSql.Find(t, "SET");
        if (set < 0) return;
        int from = TSql.Find(t, "FROM", set), where = TSql.Find(t, "WHERE", set);
        int end = from >= 0 ? from : where >= 0 ? where : t.Count;
        // strip "T." from the assigned columns
        int depth = 0;
        for (int i = set + 1; i < end; i++)
        {
            if (t[i].Kind == Tk.LParen) depth++;
            else if (t[i].Kind == Tk.RParen) depth--;
            bool start = t[i - 1].Kind == Tk.Comma || i == set + 1;
            if (depth == 0 && start)
                while (i + 2 < end && t[i].IsName && t[i + 1].Kind == Tk.Dot && t[i + 2].IsName) { t.RemoveRange(i, 2); end -= 2; if (from >= 0) from -= 2; if (where >= 0) where -= 2; }
        }
        if (from < 0) return;
        string target = t[1].Text;
        var fromPart = t.GetRange(from + 1, t.Count - from - 1);
        string table = ResolveAlias(target, fromPart);
        var setPart = t.GetRange(set + 1, from - set - 1);
        for (int i = 0; i + 1 < setPart.Count; i++)
            if (setPart[i].IsName && setPart[i].Text.Equals(target, StringComparison.OrdinalIgnoreCase) && setPart[i + 1].Kind == Tk.Dot) setPart[i] = new Token(Tk.Ident, table);
        var r = new List<Token> { W("UPDATE"), new Token(Tk.Ident, table), W("SET") };
        r.AddRange(setPart);
        r.AddRange(RowidIn(target, fromPart));
        t = r;
    }

    void Delete()
    {
        // DELETE [FROM] T FROM T JOIN ... WHERE ...
        int i = 1;
        if (t.Count > 1 && t[1].Is("FROM")) i = 2;
        if (i >= t.Count) return;
        int second = TSql.Find(t, "FROM", i + 1);
        if (second < 0)
        {
            if (i == 1) t.Insert(1, W("FROM"));
            return;
        }
        string target = t[i].Text;
        var fromPart = t.GetRange(second + 1, t.Count - second - 1);
        var r = new List<Token> { W("DELETE"), W("FROM"), new Token(Tk.Ident, ResolveAlias(target, fromPart)) };
        r.AddRange(RowidIn(target, fromPart));
        t = r;
    }

    List<Token> RowidIn(string target, List<Token> fromPart)
    {
        var r = new List<Token> { W("WHERE"), W("rowid"), W("IN"), new Token(Tk.LParen, "("), W("SELECT"), new Token(Tk.Ident, target), new Token(Tk.Dot, "."), W("rowid"), W("FROM") };
        r.AddRange(fromPart);
        r.Add(new Token(Tk.RParen, ")"));
        return r;
    }

    static string ResolveAlias(string name, List<Token> fromPart)
    {
        for (int i = 1; i < fromPart.Count; i++)
            if (fromPart[i].IsName && fromPart[i].Text.Equals(name, StringComparison.OrdinalIgnoreCase))
            {
                int k = fromPart[i - 1].Is("AS") ? i - 2 : i - 1;
                if (k >= 0 && fromPart[k].IsName && !Keywords(fromPart[k])) return fromPart[k].Text;
            }
        return name;
    }

    /// <summary>CREATE TABLE keeps SQL Server's type names (the stand-in reads them back for the column metadata); text columns compare case- and accent-insensitively.</summary>
    string Ddl()
    {
        if (t[0].Is("CREATE") && t.Count > 3 && t[1].Is("TABLE"))
        {
            int open = t.FindIndex(x => x.Kind == Tk.LParen);
            var items = TSql.Items(t, open + 1, TSql.Close(t, open));
            return TSql.Render(t.GetRange(0, open)) + " (" + string.Join(", ", items.Select(ColumnDef)) + ")";
        }
        return TSql.Render(t);
    }

    static string ColumnDef(List<Token> item)
    {
        // Only an item starting with PRIMARY passes through as a table-level constraint. SQL
        // Server also takes CONSTRAINT, UNIQUE, FOREIGN KEY and CHECK items there, which this code
        // reads as column definitions named by their first word.
        if (item.Count < 2 || item[0].Is("PRIMARY"))
            return TSql.Render(item);
        // name, type words (with (n), (max) or (p,s)), then the constraints
        int i = 2;
        if (i < item.Count && item[i].Kind == Tk.LParen) i = TSql.Close(item, i) + 1;
        var type = TSql.Render(item.GetRange(1, i - 1).Select(x => x.Kind == Tk.Ident ? W(x.Text) : x)).Replace("(max)", "(-1)", StringComparison.OrdinalIgnoreCase); // SQLite takes numbers only there
        var ct = ColType.Parse(type);
        var def = "[" + item[0].Text + "] " + type;
        var rest = item.GetRange(i, item.Count - i);
        // a DEFAULT literal of a typed column is stored in that type
        for (int k = 0; k + 1 < rest.Count; k++)
            if (rest[k].Is("DEFAULT"))
            {
                int v = k + 1; while (v < rest.Count && rest[v].Kind == Tk.LParen) v++;
                if (v < rest.Count && rest[v].Kind == Tk.Str) rest[v] = Literal(rest[v], type);
            }
        return def + (rest.Count > 0 ? " " + TSql.Render(rest) : "") + (ct is { IsText: true } ? " COLLATE CI_AI" : "");
    }
}
