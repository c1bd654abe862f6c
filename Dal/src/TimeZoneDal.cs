/*
 * Reads and writes rows of the TimeZone table through SqliteHelper2, building each SQL statement
 * as a string with values quoted by QuotedStr or converted with AsIntegerF. A row holds an Id, a
 * name, six time columns for each of seven day groups and six for each of three holiday groups, 62
 * columns in all. GetDefault calls AddDefault first, so the table gets a seeded row before it is
 * read. Add takes a fresh ID from GetNextID and writes it back into the model, and Update depends
 * on that write-back to find and renumber the row it just inserted.
 */
using Model;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Dal
{
    /// <summary>
    /// Stateless: every method takes the database name and opens its own record set or statement
    /// through SqliteHelper2, so one instance can serve several databases.
    /// </summary>
    public class TimeZoneDal
    {
        /// <summary>
        /// Returns a single row, seeding the table first when it is empty, so callers get a row
        /// even on a new database.
        /// </summary>
        public DataTable GetDefault(string dbname)
        {
            // Must run before the select; without it an empty table would give an empty result.
            AddDefault(dbname);
            string sqlQuery = "select top 1 * from TimeZone ";
            return SqliteHelper2.OpenRecordSet(dbname, sqlQuery);
        }

        /// <summary>
        /// Returns every column of every row, including all 60 day and holiday time columns.
        /// </summary>
        public DataTable GetAll(string dbname)
        {
            string sqlQuery = "select * from TimeZone";
            return SqliteHelper2.OpenRecordSet(dbname, sqlQuery);
        }

        /// <summary>
        /// Returns only id and name, for pick lists where the time columns are not needed.
        /// </summary>
        public DataTable GetDisplayList(string dbname)
        {
            string sqlQuery = "select id,name from TimeZone";
            return SqliteHelper2.OpenRecordSet(dbname, sqlQuery);
        }

        /// <summary>
        /// ID passes through AsIntegerF before concatenation, so the filter is written as a numeric
        /// literal.
        /// </summary>
        public DataTable GetByID(string dbname, int ID)
        {
            string sSQL = string.Concat(new object[]
			{
				"select * from TimeZone  where ID=",
				ID.AsIntegerF()
			});
            return SqliteHelper2.OpenRecordSet(dbname, sSQL);
        }

        /// <summary>
        /// Despite the name, the result is the count of rows with this exact name, not a row; for
        /// example, one matching row gives 1 and none gives 0. DLookup returns it as object, so
        /// callers convert it themselves.
        /// </summary>
        public object GetByName(string dbname, string name)
        {
            // The where clause is passed without the word "where"; DLookup receives only the
            // condition.
            string sSQL = "  name=" + name.QuotedStr();
            return SqliteHelper2.DLookup(dbname, "TimeZone", "count(*)", sSQL);
        }

        /// <summary>
        /// Runs the same query as GetDisplayList.
        /// </summary>
        public DataTable GetNameList(string dbname)
        {
            string sqlQuery = "select id,name from TimeZone";
            return SqliteHelper2.OpenRecordSet(dbname, sqlQuery);
        }

        /// <summary>
        /// Inserts the model as a new row under a newly allocated ID and returns the result of
        /// Exec_S_Access, or 0 if anything throws. The model's ID is overwritten as a side effect.
        /// </summary>
        public int Add(string dbname, TimeZoneModel model)
        {
            // sql starts as the table name so the catch block has something to log if the failure
            // happens before the statement is built.
            string TableName = "TimeZone";
            string sql = TableName;
            int result = 0;
            try
            {
                // fldName and fldValue are matched by position, so both lists must keep the same
                // order and length (62 entries); adding or moving a column means changing both
                // lists at the same index.
                List<string> fldName = new List<string>();
                List<string> fldValue = new List<string>();
                fldName.Add("Id");
                fldName.Add("name");
                // Each day group has six columns in the order s1, e1, s2, e2, s3, e3; the pattern
                // repeats for day1 to day7 and then for holiday1 to holiday3.
                fldName.Add("day1s1");
                fldName.Add("day1e1");
                fldName.Add("day1s2");
                fldName.Add("day1e2");
                fldName.Add("day1s3");
                fldName.Add("day1e3");
                fldName.Add("day2s1");
                fldName.Add("day2e1");
                fldName.Add("day2s2");
                fldName.Add("day2e2");
                fldName.Add("day2s3");
                fldName.Add("day2e3");
                fldName.Add("day3s1");
                fldName.Add("day3e1");
                fldName.Add("day3s2");
                fldName.Add("day3e2");
                fldName.Add("day3s3");
                fldName.Add("day3e3");
                fldName.Add("day4s1");
                fldName.Add("day4e1");
                fldName.Add("day4s2");
                fldName.Add("day4e2");
                fldName.Add("day4s3");
                fldName.Add("day4e3");
                fldName.Add("day5s1");
                fldName.Add("day5e1");
                fldName.Add("day5s2");
                fldName.Add("day5e2");
                fldName.Add("day5s3");
                fldName.Add("day5e3");
                fldName.Add("day6s1");
                fldName.Add("day6e1");
                fldName.Add("day6s2");
                fldName.Add("day6e2");
                fldName.Add("day6s3");
                fldName.Add("day6e3");
                fldName.Add("day7s1");
                fldName.Add("day7e1");
                fldName.Add("day7s2");
                fldName.Add("day7e2");
                fldName.Add("day7s3");
                fldName.Add("day7e3");
                fldName.Add("holiday1s1");
                fldName.Add("holiday1e1");
                fldName.Add("holiday1s2");
                fldName.Add("holiday1e2");
                fldName.Add("holiday1s3");
                fldName.Add("holiday1e3");
                fldName.Add("holiday2s1");
                fldName.Add("holiday2e1");
                fldName.Add("holiday2s2");
                fldName.Add("holiday2e2");
                fldName.Add("holiday2s3");
                fldName.Add("holiday2e3");
                fldName.Add("holiday3s1");
                fldName.Add("holiday3e1");
                fldName.Add("holiday3s2");
                fldName.Add("holiday3e2");
                fldName.Add("holiday3s3");
                fldName.Add("holiday3e3");
                // The new ID replaces whatever ID the model carried; Update reads the old value
                // before calling Add and uses this new value to locate the inserted row.
                model.ID = SqliteHelper2.GetNextID(dbname, "TimeZone", "ID", "").AsIntegerF();
                // The ID is written as an unquoted integer; every other value goes through
                // QuotedStr and is written as a string literal.
                fldValue.Add(model.ID.IntAsStrF());
                fldValue.Add(model.Name.QuotedStr());
                fldValue.Add(model.day1s1.QuotedStr());
                fldValue.Add(model.day1e1.QuotedStr());
                fldValue.Add(model.day1s2.QuotedStr());
                fldValue.Add(model.day1e2.QuotedStr());
                fldValue.Add(model.day1s3.QuotedStr());
                fldValue.Add(model.day1e3.QuotedStr());
                fldValue.Add(model.day2s1.QuotedStr());
                fldValue.Add(model.day2e1.QuotedStr());
                fldValue.Add(model.day2s2.QuotedStr());
                fldValue.Add(model.day2e2.QuotedStr());
                fldValue.Add(model.day2s3.QuotedStr());
                fldValue.Add(model.day2e3.QuotedStr());
                fldValue.Add(model.day3s1.QuotedStr());
                fldValue.Add(model.day3e1.QuotedStr());
                fldValue.Add(model.day3s2.QuotedStr());
                fldValue.Add(model.day3e2.QuotedStr());
                fldValue.Add(model.day3s3.QuotedStr());
                fldValue.Add(model.day3e3.QuotedStr());
                fldValue.Add(model.day4s1.QuotedStr());
                fldValue.Add(model.day4e1.QuotedStr());
                fldValue.Add(model.day4s2.QuotedStr());
                fldValue.Add(model.day4e2.QuotedStr());
                fldValue.Add(model.day4s3.QuotedStr());
                fldValue.Add(model.day4e3.QuotedStr());
                fldValue.Add(model.day5s1.QuotedStr());
                fldValue.Add(model.day5e1.QuotedStr());
                fldValue.Add(model.day5s2.QuotedStr());
                fldValue.Add(model.day5e2.QuotedStr());
                fldValue.Add(model.day5s3.QuotedStr());
                fldValue.Add(model.day5e3.QuotedStr());
                fldValue.Add(model.day6s1.QuotedStr());
                fldValue.Add(model.day6e1.QuotedStr());
                fldValue.Add(model.day6s2.QuotedStr());
                fldValue.Add(model.day6e2.QuotedStr());
                fldValue.Add(model.day6s3.QuotedStr());
                fldValue.Add(model.day6e3.QuotedStr());
                fldValue.Add(model.day7s1.QuotedStr());
                fldValue.Add(model.day7e1.QuotedStr());
                fldValue.Add(model.day7s2.QuotedStr());
                fldValue.Add(model.day7e2.QuotedStr());
                fldValue.Add(model.day7s3.QuotedStr());
                fldValue.Add(model.day7e3.QuotedStr());
                fldValue.Add(model.holiday1s1.QuotedStr());
                fldValue.Add(model.holiday1e1.QuotedStr());
                fldValue.Add(model.holiday1s2.QuotedStr());
                fldValue.Add(model.holiday1e2.QuotedStr());
                fldValue.Add(model.holiday1s3.QuotedStr());
                fldValue.Add(model.holiday1e3.QuotedStr());
                fldValue.Add(model.holiday2s1.QuotedStr());
                fldValue.Add(model.holiday2e1.QuotedStr());
                fldValue.Add(model.holiday2s2.QuotedStr());
                fldValue.Add(model.holiday2e2.QuotedStr());
                fldValue.Add(model.holiday2s3.QuotedStr());
                fldValue.Add(model.holiday2e3.QuotedStr());
                fldValue.Add(model.holiday3s1.QuotedStr());
                fldValue.Add(model.holiday3e1.QuotedStr());
                fldValue.Add(model.holiday3s2.QuotedStr());
                fldValue.Add(model.holiday3e2.QuotedStr());
                fldValue.Add(model.holiday3s3.QuotedStr());
                fldValue.Add(model.holiday3e3.QuotedStr());
                // FillSQLStatement turns the two parallel lists into the column and value part
                // that follows the table name.
                sql = "insert into " + TableName + " " + CommonClass.FillSQLStatement(fldName, fldValue, false);
                result = SqliteHelper2.Exec_S_Access(dbname, sql);
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
            }
            catch (Exception ex)
            {
                // On failure the statement built so far and the exception message are both written
                // out, and result stays 0.
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }
            return result;
        }
        /// <summary>
        /// Seeds one row only when the table has no names counted; otherwise it returns at once, so
        /// repeated calls (one per GetDefault) insert at most once.
        /// </summary>
        public void AddDefault(string dbname)
        {
            if (SqliteHelper2.DCountF(dbname, "TimeZone", "name", "").AsIntegerF() > 0)
            {
                return;
            }
            // The seeded row has the fixed ID 1, not one from GetNextID; this is safe to assume
            // only because the table is empty at this point.
            string TableName = "TimeZone";
            string sql = TableName;
            int result = 0;
            try
            {
                List<string> fldName = new List<string>();
                List<string> fldValue = new List<string>();
                fldName.Add("Id");
                fldName.Add("name");
                fldName.Add("day1s1");
                fldName.Add("day1e1");
                fldName.Add("day1s2");
                fldName.Add("day1e2");
                fldName.Add("day1s3");
                fldName.Add("day1e3");
                fldName.Add("day2s1");
                fldName.Add("day2e1");
                fldName.Add("day2s2");
                fldName.Add("day2e2");
                fldName.Add("day2s3");
                fldName.Add("day2e3");
                fldName.Add("day3s1");
                fldName.Add("day3e1");
                fldName.Add("day3s2");
                fldName.Add("day3e2");
                fldName.Add("day3s3");
                fldName.Add("day3e3");
                fldName.Add("day4s1");
                fldName.Add("day4e1");
                fldName.Add("day4s2");
                fldName.Add("day4e2");
                fldName.Add("day4s3");
                fldName.Add("day4e3");
                fldName.Add("day5s1");
                fldName.Add("day5e1");
                fldName.Add("day5s2");
                fldName.Add("day5e2");
                fldName.Add("day5s3");
                fldName.Add("day5e3");
                fldName.Add("day6s1");
                fldName.Add("day6e1");
                fldName.Add("day6s2");
                fldName.Add("day6e2");
                fldName.Add("day6s3");
                fldName.Add("day6e3");
                fldName.Add("day7s1");
                fldName.Add("day7e1");
                fldName.Add("day7s2");
                fldName.Add("day7e2");
                fldName.Add("day7s3");
                fldName.Add("day7e3");
                fldName.Add("holiday1s1");
                fldName.Add("holiday1e1");
                fldName.Add("holiday1s2");
                fldName.Add("holiday1e2");
                fldName.Add("holiday1s3");
                fldName.Add("holiday1e3");
                fldName.Add("holiday2s1");
                fldName.Add("holiday2e1");
                fldName.Add("holiday2s2");
                fldName.Add("holiday2e2");
                fldName.Add("holiday2s3");
                fldName.Add("holiday2e3");
                fldName.Add("holiday3s1");
                fldName.Add("holiday3e1");
                fldName.Add("holiday3s2");
                fldName.Add("holiday3e2");
                fldName.Add("holiday3s3");
                fldName.Add("holiday3e3");
                // Values follow the same 62-position order as fldName: ID, name, then six time
                // strings per day group and per holiday group.
                fldValue.Add("1");
                fldValue.Add("24-Hour Accessible".QuotedStr());
                // For each of the seven day groups the first pair is 00:00 to 23:59 and the other
                // four columns are 00:00, e.g. day1s1 = 00:00 and day1e1 = 23:59.
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("23:59".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("23:59".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("23:59".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("23:59".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("23:59".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("23:59".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("23:59".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                // All 18 holiday columns are 00:00.
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                fldValue.Add("00:00".QuotedStr());
                // Failures are logged only; AddDefault returns nothing, so GetDefault continues
                // with its select either way.
                sql = "insert into " + TableName + " " + CommonClass.FillSQLStatement(fldName, fldValue, false);
                result = SqliteHelper2.Exec_S_Access(dbname, sql);
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
            }
            catch (Exception ex)
            {
                CommonClass.ConsoleWrite2("error:" + sql.ToString());
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }
        }

        /// <summary>
        /// Replace is done as insert, then delete of the old row, then the new row takes the old ID,
        /// so references to the ID stay valid. If Add fails, the old row is kept and 0 is returned.
        /// </summary>
        public int Update(string dbname, TimeZoneModel model)
        {
            // Captured before Add, which replaces model.ID with the newly allocated ID.
            int oldID = model.ID;
            // A result of 0, including one from an exception inside Add, skips the delete and
            // renumber steps, leaving the table untouched.
            int result = Add(dbname, model);
            if (result > 0)
            {
                // The old row must be deleted before the renumber; otherwise two rows would carry
                // oldID for a moment. Example: oldID 3 and Add allocates 8, so row 3 is deleted
                // and row 8 becomes row 3.
                SqliteHelper2.Exec_S_Access(dbname, "delete from TimeZone  where [ID]=" + oldID.ToString());
                // The results of the delete and the renumber are not checked; the value returned
                // is the one from Add.
                SqliteHelper2.Exec_S_Access(dbname, "update TimeZone set [ID]=" + oldID.ToString() + " where [ID]=" + model.ID.ToString());
                // Restores the caller's ID so the model again matches the stored row.
                model.ID = oldID;
            }
            return result;
        }

        /// <summary>
        /// Returns the value of Exec_S_Access; no row matching ID is not treated as an error here.
        /// </summary>
        public int Delete(string dbname, int ID)
        {
            string sSQL = "delete from TimeZone  where ID=" + ID.ToString();
            return SqliteHelper2.Exec_S_Access(dbname, sSQL);
        }
    }
}
