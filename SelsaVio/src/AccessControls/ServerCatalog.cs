/*
 * Runs parameterised statements against the server catalogue: Open returns a query's rows as a
 * DataTable, and Exec returns the count of affected rows. Each call opens its own connection from
 * SqliteHelper2 and disposes it before returning.
 */
using System.Data;
using System.Data.OleDb;
using Dal;

namespace AccessControls
{
    /// <summary>
    /// Statements of the edit dialogs on the server catalogue (PushDB\Server.mdb), the values
    /// passed as ? parameters in order.
    /// </summary>
    static class ServerCatalog
    {
        public static DataTable Open(string sql, params object[] values)
        {
            DataTable dt = new DataTable();
            using (OleDbConnection conn = SqliteHelper2.getServerDBConnection())
            using (OleDbDataAdapter da = new OleDbDataAdapter(Command(conn, sql, values)))
                da.Fill(dt);
            return dt;
        }

        public static int Exec(string sql, params object[] values)
        {
            using (OleDbConnection conn = SqliteHelper2.getServerDBConnection())
                return Command(conn, sql, values).ExecuteNonQuery();
        }

        private static OleDbCommand Command(OleDbConnection conn, string sql, object[] values)
        {
            OleDbCommand cmd = new OleDbCommand(sql, conn);
            // OleDb binds parameters by position, not by name, so values must follow the order of
            // the ? marks in sql.
            foreach (object value in values)
                cmd.Parameters.AddWithValue("?", value);
            return cmd;
        }
    }
}
