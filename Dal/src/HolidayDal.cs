/*
 * Reads and writes HolidayPush rows in a named database through SqliteHelper2, building each
 * statement as text with values quoted by CommonClass.T11. Update is composed from GetByName,
 * Delete and Add, called in that order, and puts the previous rows back when the insert returns
 * zero. GetAll adds a label column derived from the type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Data;
using Model;

namespace Dal
{
    public class HolidayDal
    {

        /// <summary>
        /// Overwrites model.ID with the next ID from the table, so the caller's model holds the
        /// stored ID afterwards. Returns the helper's result, or 0 when an exception comes before
        /// the insert returns.
        /// </summary>
        public int Add(string dbname, HolidayModel model)
        {
            // This text is replaced before execution; it is only what the catch logs if the ID
            // lookup or formatting throws.
            string sql = @"insert into HolidayPush([Id],Name,StartDay,EndDay,Type,Loop) values(@ID,@Name,@StartDay,@EndDay,@Type,@Loop)";
            int ret = 0;
            try
            {
                // Fields and Values are parallel lists: entry n of each forms one column-value
                // pair for FillSQLStatement, so both lists must keep the same order.
                List<string> Fields = new List<string>();
                List<string> Values = new List<string>();
                Fields.Add("ID");
                Fields.Add("Name");
                Fields.Add("StartDay");
                Fields.Add("EndDay");
                Fields.Add("Type");
                Fields.Add("Loop");
                model.ID = CommonClass.T11.AsIntegerF (SqliteHelper2.GetNextID(dbname, "HolidayPush", "ID", ""));
                Values.Add(CommonClass.T11.IntAsStrF(model.ID));
                Values.Add(CommonClass.T11.QuotedStr( model.Name));
                Values.Add(CommonClass.T11.QuotedStr( model.StartDay));
                Values.Add(CommonClass.T11.QuotedStr( model.EndDay));
                Values.Add(CommonClass.T11.IntAsStrF(model.Type));
                Values.Add(CommonClass.T11.IntAsStrF(model.Loop));

                sql = "insert into HolidayPush " + CommonClass.FillSQLStatement(Fields, Values, false);

                ret = SqliteHelper2.Exec_S_Access(dbname, sql);
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
            }
            catch (Exception ex)
            {
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }
            return ret;
        }

        /// <summary>
        /// Removes every row with that name, not just one.
        /// </summary>
        public int Delete(string dbname, string name)
        {
            string sql = "delete from HolidayPush where name=" + CommonClass.T11.QuotedStr(name);

            return SqliteHelper2.Exec_S_Access(dbname, sql);
        }
        /// <summary>
        /// The new row gets a fresh ID from Add, not the old one. When Add returns 0, the saved
        /// rows are inserted again with their old IDs, so a failed insert does not lose the
        /// holiday.
        /// </summary>
        public int Update(string dbname, HolidayModel model)
        {
            DataTable old = GetByName(dbname, model.Name);
            Delete(dbname, model.Name);
            int ret = Add(dbname, model);
            if (ret == 0)
            {
                foreach (DataRow row in old.Rows)
                {
                    List<string> Fields = new List<string> { "ID", "Name", "StartDay", "EndDay", "Type", "Loop" };
                    List<string> Values = new List<string>();
                    Values.Add(CommonClass.T11.IntAsStrF(Convert.ToInt32(row["ID"])));
                    Values.Add(CommonClass.T11.QuotedStr(Convert.ToString(row["Name"])));
                    Values.Add(CommonClass.T11.QuotedStr(Convert.ToString(row["StartDay"])));
                    Values.Add(CommonClass.T11.QuotedStr(Convert.ToString(row["EndDay"])));
                    Values.Add(CommonClass.T11.IntAsStrF(Convert.ToInt32(row["Type"])));
                    Values.Add(CommonClass.T11.IntAsStrF(Convert.ToInt32(row["Loop"])));
                    SqliteHelper2.Exec_S_Access(dbname, "insert into HolidayPush " + CommonClass.FillSQLStatement(Fields, Values, false));
                }
            }
            return ret;
        }

        public DataTable GetAll(string dbname)
        {
            // Types 0, 1 and 2 map to label keys. Any other type has no ELSE branch and yields
            // NULL.
            string sql = "select *,(case when type=0 then 'HolidayType_1' " +
                       " when type=1 then 'HolidayType_2' " +
                       " when type=2 then 'HolidayType_3' End) as HolidayType from HolidayPush";

            return SqliteHelper2.OpenRecordSet(dbname, sql);
        }

        public DataTable GetByName(string dbname, string name)
        {
            string sql = "select * from HolidayPush   where Name==" + CommonClass.T11.QuotedStr(name);
            DataTable list = SqliteHelper2.OpenRecordSet(dbname, sql);
            // Null and no rows both become an empty DataTable, so Update's restore loop simply
            // runs zero times when nothing existed.
            if (list == null || list.Rows.Count == 0)
            {
                return new DataTable();                
            }
            else
                return list;
        }
    }
}
