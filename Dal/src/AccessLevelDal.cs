/*
 * Reads and writes rows of the AccessLevel table in the SQLite database named by each call's
 * dbname, building every SQL statement as text. Add gives the model a new ID before inserting.
 * Update matches rows on that ID. Delete and GetByName match on the name through a LIKE pattern
 * that EscapeLike prepares so the name is taken literally. GetAll joins TimeZone to show each
 * level's time slot name. The class keeps no state between calls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SQLite;
using System.Windows.Forms;
using System.Data.Common;
namespace Dal
{
    public class AccessLevelDal
    {
        /// <summary>
        /// Returns 0 if any step throws, because the exception is only logged. Otherwise it returns
        /// what Exec_S_Access gives back. Model.ID is overwritten even when the insert later fails.
        /// </summary>
        public int Add(string dbname,Model.AccessLevelModel model)
        {
            string sql = "insert into AccessLevel(Name,,) values(@Name,@TimeZoneID,@DoorID)";
            int result = 0;
            try
            {
                List<String> fileds = new List<string>();

                List<String> values = new List<string>();
                // Fields and values pair up by position, so both lists must keep the order ID,
                // Name, TimeZoneID, DoorID.
                fileds.Add("ID");
                fileds.Add("Name");
                fileds.Add("TimeZoneID");
                fileds.Add("DoorID");


                // A fresh ID is taken on every call.
                model.ID = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID(dbname, "AccessLevel", "ID", ""));
                values.Add(CommonClass.T11.IntAsStrF(model.ID));
                values.Add(CommonClass.T11.QuotedStr(model.Name));
                values.Add(CommonClass.T11.IntAsStrF(model.TimeZoneID));
                values.Add(CommonClass.T11.IntAsStrF(model.DoorID));
                // The earlier text of sql is only seen in the log if ID lookup or value formatting
                // throws first.
                sql = "insert into AccessLevel " + CommonClass.FillSQLStatement(fileds, values,false);
                result = SqliteHelper2.Exec_S_Access(dbname, sql);
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
            }
            catch (Exception ex)
            {
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }
            return result;

        }
        public int Delete(string dbname, string name)
        {
            // Every matching row is removed. SQLite's default LIKE ignores ASCII case, so "Staff"
            // also deletes "staff".
            string sql = "delete from AccessLevel where name Like " + CommonClass.T11.QuotedStr(EscapeLike(name)) + " escape '\\'";

            return SqliteHelper2.Exec_S_Access(dbname, sql.ToString());
        }
        public int Update(string dbname,Model.AccessLevelModel model)
        {
            // The row is changed in place, so it keeps its ID.
            string sql = "update AccessLevel set [Name]=" + CommonClass.T11.QuotedStr(model.Name)
                + ",[TimeZoneID]=" + CommonClass.T11.IntAsStrF(model.TimeZoneID)
                + ",[DoorID]=" + CommonClass.T11.IntAsStrF(model.DoorID)
                + " where [ID]=" + model.ID.ToString();
            return SqliteHelper2.Exec_S_Access(dbname, sql);
        }
        public Model.AccessLevelModel GetByName(string dbname,string name)
        {
            // Several rows can match, since case is ignored, but only the first row is returned.
            string sql = "select * from AccessLevel  where name Like "+ CommonClass.T11.QuotedStr(EscapeLike(name)) + " escape '\\'";
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname,sql);
            if (dt == null || dt.Rows.Count == 0)
            {
                return null;
            }
            Model.AccessLevelModel _tmpModel = new Model.AccessLevelModel();
            DataRow dw = dt.Rows[0];
            
            _tmpModel.ID = CommonClass.T11.AsIntegerF(dw["ID"].ToString());
            _tmpModel.Name = dw["Name"].ToString();
            _tmpModel.TimeZoneID = CommonClass.T11.AsIntegerF(dw["TimeZoneID"].ToString());
            _tmpModel.DoorID= CommonClass.T11.AsIntegerF(dw["DoorID"].ToString());
            return _tmpModel;
        }
        public DataTable GetAll(string dbname)
        {
            // The left join keeps levels whose timezoneid has no TimeZone row, and their TimeSlot
            // is then null.
            string sql = "select a.id,a.name,t.name as TimeSlot,a.doorid from AccessLevel as a left join TimeZone as  t on a.timezoneid=t.id";
            return SqliteHelper2.OpenRecordSet(dbname, sql);
        }
        private static string EscapeLike(string value)
        {
            if (value == null)
            {
                return value;
            }
            // Backslashes are doubled first, so the escapes added next are not doubled again. For
            // example, "a_b%" becomes "a\_b\%". A null value passes through unchanged.
            return value.Replace("\\", "\\\\").Replace("%", "\\%").Replace("_", "\\_");
        }
    }
}
