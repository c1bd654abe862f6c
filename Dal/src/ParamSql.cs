/*
 * Turns a statement with @p0, @p1, … placeholders and a matching value array into an ADO.NET
 * command on an Access (OLE DB), MySQL (ODBC) or SQL Server connection, and runs it. Open reads
 * into a DataTable, Exec writes and returns the affected row count, and Rows and ByTime build on
 * Open to map rows into models. Every call opens and disposes its own connection, so calls share
 * no connection state.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Globalization;
using System.Text.RegularExpressions;

namespace Dal
{
    /// <summary>
    /// Runs the data classes' statements with their values bound as parameters @p0, @p1, … (in
    /// order of appearance), on the database SqliteHelper2 routes the name to: OpenRecordSet's for
    /// reads, Exec_S_Access's for writes. Failures are logged and give null / 0 as there.
    /// </summary>
    internal static class ParamSql
    {
        public static DataTable Open(string dbname, string sql, params object[] values)
        {
            DBData dbx = SqliteHelper2.GetDBRec(dbname);
            try
            {
                using (DbConnection conn = Connect(dbx.dbtype, dbx.connectionstring))
                using (DbCommand cmd = Prepare(conn, dbx.dbtype, SqliteHelper2.FixMySQLStatement(dbname, sql), values))
                {
                    DataTable dt = new DataTable();
                    using (DbDataReader reader = cmd.ExecuteReader())
                        dt.Load(reader);
                    return dt;
                }
            }
            catch (Exception ex)
            {
                CommonClass.T11.AddToLog(ex.Message + ":" + sql, 0);
                return null;
            }
        }

        public static int Exec(string dbname, string sql, params object[] values)
        {
            DBData dbx = SqliteHelper2.GetDBRec(dbname);
            // In client mode, every database except "Server" is written through the local Access
            // connection string, whatever type GetDBRec reports; Open reads by the record as it
            // is.
            bool client = !CommonClass.gConnRec.Iservermode && dbname != "Server";
            DBConnType type = client ? DBConnType.Access : dbx.dbtype;
            try
            {
                using (DbConnection conn = Connect(type, client ? CommonClass.T11.GetConnectionString() : dbx.connectionstring))
                using (DbCommand cmd = Prepare(conn, type, SqliteHelper2.FixMySQLStatement(dbname, sql), values))
                    return cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                CommonClass.T11.AddToLog(ex.Message + ":" + sql, 0);
                // Only a failure sets ErrorException; a successful write leaves it as it was.
                CommonClass.T11.ErrorException = ex.Message;
                return 0;
            }
        }

        /// <summary>The rows of the query, each turned into a model by map; empty when the query fails.</summary>
        public static List<T> Rows<T>(string dbname, string sql, Func<DataRow, T> map, params object[] values)
        {
            List<T> list = new List<T>();
            DataTable dt = Open(dbname, sql, values);
            if (dt != null)
                foreach (DataRow row in dt.Rows)
                    list.Add(map(row));
            return list;
        }

        /// <summary>
        /// The rows of table whose timeField lies between start and end (texts like
        /// "2024-3-5 00:00:00"), of one device when sn is given, in time order.
        /// </summary>
        public static List<T> ByTime<T>(string dbname, string table, string timeField, string snField, string start, string end, string sn, Func<DataRow, T> map)
        {
            // Only the table and column names are pasted into the text, and the shown callers pass
            // literals for them; start, end and sn are bound as parameters.
            string sql = "select * from " + table + " where " + timeField + " >= @p0 and " + timeField + " <= @p1";
            // Convert.ToDateTime throws on an unreadable start or end before any query runs, and
            // that exception is not caught here.
            List<object> values = new List<object> { Convert.ToDateTime(start, CultureInfo.InvariantCulture), Convert.ToDateTime(end, CultureInfo.InvariantCulture) };
            if (!string.IsNullOrEmpty(sn))
            {
                // sn takes @p2 because the two dates already hold @p0 and @p1; a null or empty sn
                // leaves the device filter off.
                sql += " and " + snField + " = @p2";
                values.Add(sn);
            }
            return Rows(dbname, sql + " order by " + timeField, map, values.ToArray());
        }

        /// <summary>A stored date/time column: DateTime.MinValue when empty.</summary>
        public static DateTime AsDate(object value)
        {
            if (CommonClass.T11.AsstringF(value).Trim() == "")
                return DateTime.MinValue;
            // A column already read as DateTime is returned unchanged; text such as "2024-3-5
            // 08:00:00" is parsed with the invariant culture.
            return value is DateTime ? (DateTime)value : Convert.ToDateTime(value, CultureInfo.InvariantCulture);
        }

        private static DbConnection Connect(DBConnType type, string connectionString)
        {
            if (type == DBConnType.Access)
                return new OleDbConnection(connectionString);
            if (type == DBConnType.MySQL)
                return new OdbcConnection(connectionString);
            return new SqlConnection(connectionString);
        }

        private static DbCommand Prepare(DbConnection conn, DBConnType type, string sql, object[] values)
        {
            conn.Open();
            DbCommand cmd = conn.CreateCommand();
            // ODBC uses positional ? markers, so for MySQL each @pN becomes ?, and the
            // placeholders must then appear in the text in the same order as the values in the
            // array.
            cmd.CommandText = type == DBConnType.MySQL ? Regex.Replace(sql, @"@p\d+", "?") : sql;
            for (int i = 0; i < values.Length; i++)
            {
                DbParameter p = cmd.CreateParameter();
                p.ParameterName = "@p" + i;
                // A null, such as the one DeviceCmdDal.DateOrNull returns, is stored as a database
                // NULL.
                p.Value = values[i] ?? DBNull.Value;
                cmd.Parameters.Add(p);
            }
            return cmd;
        }
    }
}
