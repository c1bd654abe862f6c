/*
 * Reads and writes the Workcode table by building SQL text and handing it to SqliteHelper2 for the
 * named database. Add and Update fill @ markers from SQLiteParameter arrays through
 * CommonClass.GetSQLFromSQLlite. AddAccess splices values in with string Replace, and Delete
 * builds its statements by concatenation. Both Get overloads copy rows onto WorkcodeModel objects.
 * Both return null for an empty dbname before any query runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using System.Data.SQLite;
using Model;

namespace Dal
{
    /// <summary>
    /// Access to the Workcode table.
    /// </summary>
    public class WorkcodeDal
    {

        public static int Add(string dbname, WorkcodeModel workcode)
        {
            StringBuilder strSql=new StringBuilder();

            // The @ markers are filled by GetSQLFromSQLlite from the parameters below, and the
            // string values reach it already wrapped by QuotedStr.
            strSql.Append("insert into Workcode([ID],workcode,workname) values(@id,@workcode,@workname)");

            // Add always assigns a new ID over workcode.ID, while AddAccess keeps the caller's ID.
            workcode.ID = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID(dbname, "Workcode", "ID", ""));
            // Each parameter name must match its marker in the statement text exactly, or that
            // marker is not filled.
            SQLiteParameter[] parameters = {
                					new SQLiteParameter("@id", workcode.ID),
					               new SQLiteParameter("@workcode", CommonClass.T11.QuotedStr(workcode.WorkCode)),
					                new SQLiteParameter("@workname", CommonClass.T11.QuotedStr(workcode.WorkName))};


             string sql = CommonClass.GetSQLFromSQLlite(strSql.ToString(), parameters);

            // There is no try/catch here, so exceptions from GetNextID or from the execution reach
            // the caller, unlike in AddAccess.
            return SqliteHelper2.Exec_S_Access(dbname, sql);
           
        }

        /// <summary>
        /// Returns nothing. The execution result is dropped and any exception is only logged, so a
        /// caller cannot tell whether the row was inserted.
        /// </summary>
        public static void AddAccess(string dbname, WorkcodeModel workcode)
        {
            try
            {
                string sql = "insert into Workcode([ID],workcode,workname) values(@id,@workcode,@workname)";
                // "@id" is replaced first. "@workcode" and "@workname" share only the prefix
                // "@work" and neither contains the other, so their order does not change the
                // result.
                sql = sql.Replace("@id", CommonClass.T11.IntAsStrF (workcode.ID));
                sql = sql.Replace("@workcode", CommonClass.T11.QuotedStr(workcode.WorkCode));                
                sql = sql.Replace("@workname", CommonClass.T11.QuotedStr(workcode.WorkName));

                int ret = 0;

               
                ret = SqliteHelper2.Exec_S_Access(dbname, sql);

                
               
            }
            catch (Exception ex)
            { 
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }

        }

        /// <summary>
        /// Only the name is updated, matched on the code. ID and DevSN are unchanged.
        /// </summary>
        public static int Update(string dbname, WorkcodeModel workcode)
        {
            StringBuilder strSql = new StringBuilder();
            // The trailing space keeps the substituted name apart from the "where" that follows.
            strSql.Append("update Workcode set workname=@workname ");
            // Every row with this code gets the new name, and a code with no row changes nothing.
            strSql.Append("where workcode=@workcode");
            SQLiteParameter[] parameters = {
					new SQLiteParameter("@workname", CommonClass.T11.QuotedStr(workcode.WorkName)),
					new SQLiteParameter("@workcode", CommonClass.T11.QuotedStr(workcode.WorkCode))};


   
            string sql = CommonClass.GetSQLFromSQLlite(strSql.ToString(), parameters);

            return SqliteHelper2.Exec_S_Access(dbname, sql);
        }

        public static DataTable GetAll(string dbname)
        {
            string sql = "select * from WorkCode";

            return SqliteHelper2.OpenRecordSet(dbname, sql);
        }

        /// <summary>
        /// With no match, this returns an empty model rather than null. An empty dbname returns
        /// null. With several matches, the last row wins.
        /// </summary>
        public static WorkcodeModel Get(string dbname, string code)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("select * ");
            sb.Append("  from Workcode ");
            sb.Append("  where workcode=" + CommonClass.T11.QuotedStr(code));
            // The query text is already built, but no query is run when dbname is empty.
            if (dbname == "")
                return null;
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            
            WorkcodeModel wk = new WorkcodeModel();
            if (dt != null)
            {
                // Each matching row overwrites the same model, so only the last row's values
                // remain.
                foreach (DataRow row in dt.Rows)
                {
                    wk.ID =CommonClass.T11.AsIntegerF(row["ID"]);
                    wk.DevSN =CommonClass.T11.AsstringF(row["DevSN"]);
                    wk.WorkCode =CommonClass.T11.AsstringF(row["WorkCode"]);
                    wk.WorkName = CommonClass.T11.AsstringF(row["WorkName"]);
                }
               
            }


            return wk;
        }
        public static List<WorkcodeModel> Get(string dbname)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("select * ");
            sb.Append("  from Workcode ");
            List<WorkcodeModel> workcode = new List<WorkcodeModel>();
            // An empty dbname gives null here, not an empty list, so callers must check for it.
            if (dbname == "")
                return null;
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    WorkcodeModel wk = new WorkcodeModel();
                    wk.ID =CommonClass.T11.AsIntegerF(row["ID"]);
                    wk.DevSN =CommonClass.T11.AsstringF(row["DevSN"]);
                    wk.WorkCode =CommonClass.T11.AsstringF(row["WorkCode"]);
                    wk.WorkName = CommonClass.T11.AsstringF(row["WorkName"]);

                    workcode.Add(wk);
                }
            }
            return workcode;
        }

        public static int Delete(string dbname, List<string> codes)
        {
            string sql = "";
            // Builds one ';'-separated batch with a delete per code. Duplicate codes repeat the
            // same delete, and an empty list passes an empty string to Exec_S_Access.
            for (int i = 0; i < codes.Count; i++)
            {
                sql = sql + "delete from Workcode  where  workcode  = " + CommonClass.T11.QuotedStr(codes[i]) + ";";
            }

            
           
            
            return SqliteHelper2.Exec_S_Access(dbname, sql);
        }

        public static int ClearAll(string dbname)
        {
            string sql = "delete from Workcode";

            // Unlike the other methods, this goes to the local SQLite store (ExecuteNonQuery) rather than Exec_S_Access.
            return SqliteHelper2.ExecuteNonQuery (dbname,sql);

            
        }
    }
}
