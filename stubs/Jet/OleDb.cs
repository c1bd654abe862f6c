// Stands in for the Microsoft Jet engine (MS Access .mdb files) reached through System.Data.OleDb,
// which Mono does not implement: OleDbConnection, OleDbCommand and OleDbDataAdapter with the
// members the programs call, over SQLite (System.Data.SQLite). The Jet connection string's
// Data Source names the SQLite file; the Jet password is not used. The Jet SQL the programs send
// is rewritten for SQLite as far as those statements need (JetSql below).
using System;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;

namespace Jet
{
    public class OleDbConnection : DbConnection
    {
        internal readonly SQLiteConnection Inner = new SQLiteConnection();
        private string connectionString = "";
        private string file = "";

        public OleDbConnection() { }

        public OleDbConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        /// <summary>A Jet connection string: its Data Source is the database file (a backslash path).</summary>
        public override string ConnectionString
        {
            get { return connectionString; }
            set
            {
                connectionString = value ?? "";
                DbConnectionStringBuilder jet = new DbConnectionStringBuilder { ConnectionString = connectionString };
                object source;
                file = jet.TryGetValue("Data Source", out source) ? ((string)source).Replace('\\', Path.DirectorySeparatorChar) : "";
                // Jet opens only a database that exists; ADOX.Catalog.Create makes a new one.
                Inner.ConnectionString = new SQLiteConnectionStringBuilder { DataSource = file, FailIfMissing = true }.ConnectionString;
            }
        }

        public override string DataSource { get { return file; } }
        public override string Database { get { return Path.GetFileNameWithoutExtension(file); } }
        public override string ServerVersion { get { return Inner.ServerVersion; } }
        public override ConnectionState State { get { return Inner.State; } }

        public override void Open()
        {
            if (file == "")
                throw new InvalidOperationException("The connection string names no Data Source.");
            Inner.Open();
        }

        public override void Close() { Inner.Close(); }
        public override void ChangeDatabase(string databaseName) { throw new NotSupportedException(); }
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) { return Inner.BeginTransaction(isolationLevel); }

        public new OleDbCommand CreateCommand() { return new OleDbCommand("", this); }
        protected override DbCommand CreateDbCommand() { return CreateCommand(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                Inner.Dispose();
            base.Dispose(disposing);
        }
    }

    public class OleDbCommand : DbCommand
    {
        private readonly SQLiteCommand inner = new SQLiteCommand();

        public OleDbCommand() { }
        public OleDbCommand(string cmdText) { CommandText = cmdText; }
        public OleDbCommand(string cmdText, OleDbConnection connection) { CommandText = cmdText; Connection = connection; }

        /// <summary>The statement in Jet's dialect, as the caller gave it.</summary>
        public override string CommandText { get; set; }
        public override int CommandTimeout { get { return inner.CommandTimeout; } set { inner.CommandTimeout = value; } }
        public override CommandType CommandType { get; set; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }
        public new OleDbConnection Connection { get; set; }
        protected override DbConnection DbConnection { get { return Connection; } set { Connection = (OleDbConnection)value; } }
        protected override DbTransaction DbTransaction { get; set; }

        public new OleDbParameterCollection Parameters { get { return new OleDbParameterCollection(inner.Parameters); } }
        protected override DbParameterCollection DbParameterCollection { get { return inner.Parameters; } }
        protected override DbParameter CreateDbParameter() { return inner.CreateParameter(); }

        private SQLiteCommand Ready()
        {
            inner.Connection = Connection.Inner;
            inner.CommandText = JetSql.ToSQLite(CommandText);
            return inner;
        }

        public override int ExecuteNonQuery() { return Ready().ExecuteNonQuery(); }
        public override object ExecuteScalar() { return Ready().ExecuteScalar(); }
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return Ready().ExecuteReader(behavior); }
        public override void Prepare() { }
        public override void Cancel() { inner.Cancel(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                inner.Dispose();
            base.Dispose(disposing);
        }
    }

    public class OleDbParameterCollection
    {
        private readonly SQLiteParameterCollection inner;

        internal OleDbParameterCollection(SQLiteParameterCollection inner)
        {
            this.inner = inner;
        }

        /// <summary>Jet binds parameters by position: each one named "?" fills the statement's next ? mark.</summary>
        public SQLiteParameter AddWithValue(string parameterName, object value)
        {
            return inner.AddWithValue(parameterName == "?" ? "@jet" + inner.Count : parameterName, value);
        }
    }

    public class OleDbDataAdapter : DbDataAdapter
    {
        public OleDbDataAdapter() { }
        public OleDbDataAdapter(OleDbCommand selectCommand) { SelectCommand = selectCommand; }
        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection) { SelectCommand = new OleDbCommand(selectCommandText, selectConnection); }
        public OleDbDataAdapter(string selectCommandText, string selectConnectionString) : this(selectCommandText, new OleDbConnection(selectConnectionString)) { }

        public new OleDbCommand SelectCommand
        {
            get { return (OleDbCommand)base.SelectCommand; }
            set { base.SelectCommand = value; }
        }
    }

    /// <summary>The Jet SQL the programs send, in SQLite's terms.</summary>
    static class JetSql
    {
        // #2024/3/5 08:01:02# and '2024-3-5 08:01:02' (also '1-1-1 00:00:00'): Jet reads both as date/time values; SQLite
        // compares stored dates as text, so they are written the way SQLite stores its own.
        static readonly Regex Date = new Regex(@"[#'](\d{1,4})[-/](\d{1,2})[-/](\d{1,2})(?: (\d{1,2}):(\d{1,2})(?::(\d{1,2}))?)?[#']");
        static readonly Regex Top = new Regex(@"^(\s*select\s+)top\s+(\d+)\s+(.*?)\s*;?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        static readonly Regex Conversion = new Regex(@"\b(CLng|CDbl|CCur)\s*\(([^()]*)\)", RegexOptions.IgnoreCase);
        // A ? outside a text literal is a parameter mark, filled in order (OleDbParameterCollection).
        static readonly Regex Mark = new Regex(@"'(?:[^']|'')*'|\?");

        public static string ToSQLite(string sql)
        {
            sql = Date.Replace(sql, m => m.Value[0] == m.Value[m.Value.Length - 1] ? "'" + new DateTime(Num(m, 1), Num(m, 2), Num(m, 3), Num(m, 4), Num(m, 5), Num(m, 6))
                .ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'" : m.Value);
            sql = Top.Replace(sql, "$1$3 limit $2");
            sql = Conversion.Replace(sql, m => "cast(" + m.Groups[2].Value + (m.Groups[1].Value.ToLower() == "clng" ? " as integer)" : " as real)"));
            int mark = 0;
            return Mark.Replace(sql, m => m.Value == "?" ? "@jet" + mark++ : m.Value);
        }

        static int Num(Match m, int group)
        {
            return m.Groups[group].Success ? int.Parse(m.Groups[group].Value, CultureInfo.InvariantCulture) : 0;
        }
    }
}
