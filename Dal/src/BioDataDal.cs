/*
 * Reads, writes and deletes rows of the BioData table in the database named by dbname, always
 * going through SqliteHelper2. The two Get overloads run a select and map each row into a BioData
 * with the CommonClass.T11 converters, pumping UI messages between rows. Add, AddAccess and Delete
 * send their writes through both Exec_S_Access and ExecuteNonQuery, while ClearAll uses only
 * ExecuteNonQuery. Key lists are reduced by IntegerList to comma-joined integers before they are
 * pasted into SQL text.
 */
using Model;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.Text;
using System.Windows.Forms;

namespace Dal
{
    /// <summary>
    /// 生物识别数据库操作类
    /// </summary>
    public class BioDataDal
    {
        /// <summary>
        /// 获取生物识别数据库中的全部指纹，用于对比
        /// </summary>
        /// <param name="dbname">数据库文件名称（befx，fvb等）</param>
        /// <returns>生物识别数据列表</returns>
        public static List<BioData> Get(string dbname)
        {
            // Reads every column of every row. The mapping below expects ID, PIN, Index, valid,
            // MajorVer, MinorVer, Duress, TmpStr, Type and Format to exist in the result.
            StringBuilder sb = new StringBuilder();
            sb.Append("select * ");
            sb.Append("  from BioData ");

            List<BioData> list = new List<BioData>();
            // A null table is treated like an empty one, so the method returns an empty list,
            // never null.
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    BioData fp = new BioData();
                    fp.ID = CommonClass.T11.AsIntegerF(row["ID"]);
                    fp.PIN = CommonClass.T11.AsstringF(row["PIN"]);
                    // Index and valid are converted to string before the integer conversion,
                    // unlike ID and the version fields, which are converted directly.
                    fp.Index = CommonClass.T11.AsIntegerF((CommonClass.T11.AsstringF(row["Index"])));
                    fp.Valid = CommonClass.T11.AsIntegerF(CommonClass.T11.AsstringF(row["valid"]));
                    fp.MajorVer = CommonClass.T11.AsIntegerF(row["MajorVer"]);
                    fp.MinorVer = CommonClass.T11.AsIntegerF(row["MinorVer"]);
                    fp.Duress = CommonClass.T11.AsstringF(row["Duress"]);
                    fp.TmpStr = CommonClass.T11.AsstringF(row["TmpStr"]);
                    fp.Type = CommonClass.T11.AsstringF(row["Type"]);
                    fp.Format = CommonClass.T11.AsstringF(row["Format"]);
                    list.Add(fp);

                    // Pumps pending window messages after each row so the form stays responsive on
                    // large tables. This also means other UI events can run in the middle of this
                    // loop.
                    Application.DoEvents();
                }
                return list;
            }
            else
                return list;
        }
        /// <summary>
        /// 获取生物识别数据库中指定用户的全部指纹，用于对比
        /// </summary>
        /// <param name="dbname">数据库文件名称（befx，fvb等）</param>
        /// <param name="keys">要搜索的关键字集合（即用户编码）</param>
        /// <param name="method">搜索方式（ID或PIN）</param>
        public static List<BioData> Get(string dbname, List<string> keys, string method)
        {
            StringBuilder sb = new StringBuilder();
            // Only keys that parse as whole numbers survive; for example ["12", "abc", " 7"]
            // becomes "12,7". With a null or all-invalid list, the IN list below is empty.
            string ret = IntegerList(keys);

            sb.Append("select * ");
            sb.Append("  from BioData ");
            // method is compared case-sensitively. Any value other than "ID" or "PIN" adds no
            // where clause, so every row is returned.
            if (method == "ID")
            {
                sb.Append(String.Format("  where ID in ({0}) ", ret));
            }
            else if (method == "PIN")
            {
                // The PIN side of the comparison is whatever expression GetIntSQLFun returns for
                // this database, and it is matched against the unquoted integer list.
                sb.Append(String.Format("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  in ({0}) ", ret));
            }
            List<BioData> list = new List<BioData>();
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            if (dt != null)
            {
                // Row mapping is identical to the parameterless Get, so a change to one mapping
                // belongs in the other too.
                foreach (DataRow row in dt.Rows)
                {
                    BioData fp = new BioData();
                    fp.ID = CommonClass.T11.AsIntegerF(row["ID"]);
                    fp.PIN = CommonClass.T11.AsstringF(row["PIN"]);
                    fp.Index = CommonClass.T11.AsIntegerF((CommonClass.T11.AsstringF(row["Index"])));
                    fp.Valid = CommonClass.T11.AsIntegerF(CommonClass.T11.AsstringF(row["valid"]));
                    fp.MajorVer = CommonClass.T11.AsIntegerF(row["MajorVer"]);
                    fp.MinorVer = CommonClass.T11.AsIntegerF(row["MinorVer"]);
                    fp.Duress = CommonClass.T11.AsstringF(row["Duress"]);
                    fp.TmpStr = CommonClass.T11.AsstringF(row["TmpStr"]);
                    fp.Type = CommonClass.T11.AsstringF(row["Type"]);
                    fp.Format = CommonClass.T11.AsstringF(row["Format"]);
                    list.Add(fp);

                    Application.DoEvents();
                }
                return list;
            }
            else
                return list;
        }
        /// <summary>
        /// 从数据库中获取指定用户的指纹数量
        /// </summary>
        /// <param name="dbname">数据库文件名称</param>
        /// <param name="userid">用户ID</param>
        /// <returns>一个用户的指纹数量</returns>
        public static int GetUserBioDataCountFromDB(string dbname, string userid)
        {
            long pin;
            // A userid that is not a whole number yields 0 without querying. Otherwise it is
            // re-emitted in invariant form, so only digits and an optional sign reach the SQL
            // text.
            if (!long.TryParse(userid, NumberStyles.Integer, CultureInfo.InvariantCulture, out pin))
                return 0;
            StringBuilder sb = new StringBuilder();
            sb.Append("select count(*) from BioData");
            sb.Append(string.Format("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "={0}", pin.ToString(CultureInfo.InvariantCulture)));
            DataTable dx = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            if (dx != null)
            {
                // Returns the first column of the first row, the count. An empty or null result
                // falls through to 0.
                foreach (DataRow rx in dx.Rows)
                {
                    return CommonClass.T11.AsIntegerF(rx[0]);
                }
            }
            return 0;
        }
        /// <summary>
        /// 添加一条生物识别数据（先删除同一用户、同一序号、同一类型的记录）
        /// </summary>
        public static int Add(string dbname, BioData fp)
        {
            // Step one of three removes any existing record with the same PIN, Index and Type
            // through Exec_S_Access, with the values quoted as text. In step two, AddAccess
            // inserts the new record on that same path.
            int k = SqliteHelper2.Exec_S_Access(dbname, "delete from [BioData] where ( [PIN]= " + CommonClass.T11.QuotedStr(CommonClass.T11.AsstringF(fp.PIN)) + ") and( [Index] =" + CommonClass.T11.QuotedStr(CommonClass.T11.AsstringF(fp.Index)) + ")and([type]=" + CommonClass.T11.QuotedStr(CommonClass.T11.AsstringF(fp.Type)) + ")");
            AddAccess(dbname, fp);
            // In step three, the same delete-then-insert is repeated through ExecuteNonQuery as
            // one parameterised command of two statements separated by a semicolon. Add returns
            // this call's result, not the results of the earlier calls.
            StringBuilder sb = new StringBuilder();
            sb.Append("delete from BioData ");
            sb.Append(" where Pin =@PIN and [Index]=@Index and [Type] =@Type  ");
            sb.Append(";");
            sb.Append("insert into BioData(");
            sb.Append(" [PIN] , [No] , [Index] , [Duress] , [Type] , [MajorVer] , [MinorVer] , [Format] , [TmpStr],[Valid]");
            sb.Append(") values (");
            sb.Append("@PIN , @No , @Index , @Duress , @Type , @MajorVer , @MinorVer , @Format , @TmpStr ,@Valid ");
            sb.Append(") ");
            // These names must match the @ placeholders in the text above. ID is not in this
            // column list, unlike in AddAccess.
            SQLiteParameter[] parameters = {
                new SQLiteParameter("@PIN",fp.PIN),
                new SQLiteParameter("@No",fp.No),
                new SQLiteParameter("@Index",fp.Index),
                new SQLiteParameter("@Duress",fp.Duress),
                new SQLiteParameter("@Type",fp.Type),
                new SQLiteParameter("@MajorVer",fp.MajorVer),
                new SQLiteParameter("@MinorVer",fp.MinorVer),
                new SQLiteParameter("@Format",fp.Format),
                new SQLiteParameter("@TmpStr",fp.TmpStr),
                new SQLiteParameter("@Valid",fp.Valid)
            };
            return SqliteHelper2.ExecuteNonQuery(dbname, SqliteHelper2.ConnString(dbname), sb.ToString(), parameters);
        }
        public static int AddAccess(string dbname, BioData fp)
        {
            try
            {
                // Takes the next ID from GetNextID and writes it back into fp, so the caller's
                // object carries the new ID after this call.
                fp.ID = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID(dbname, "BioData", "ID", ""));
                string sql = "insert into BioData([ID] , [PIN] , [No] , [Index] , [Duress] , [Type] , [MajorVer] , [MinorVer] , [Format] , [TmpStr],[Valid]) values (@ID , @PIN , @No , @Index , @Duress , @Type , @MajorVer , @MinorVer , @Format , @TmpStr ,@Valid ) ";
                // Placeholders are filled by plain text replacement. Every key except @ID includes
                // the space that follows it in the template, so removing that space from the
                // template leaves the placeholder unreplaced. Strings pass through QuotedStr and
                // numbers through IntAsStrF, while Valid is quoted as text.
                sql = sql.Replace("@ID", CommonClass.T11.IntAsStrF(fp.ID));
                sql = sql.Replace("@PIN ", CommonClass.T11.QuotedStr(fp.PIN));
                sql = sql.Replace("@No ", CommonClass.T11.QuotedStr(fp.No));
                sql = sql.Replace("@Index ", CommonClass.T11.IntAsStrF(fp.Index));
                sql = sql.Replace("@Duress ", CommonClass.T11.QuotedStr(fp.Duress));
                sql = sql.Replace("@Type ", CommonClass.T11.QuotedStr(fp.Type));
                sql = sql.Replace("@MajorVer ", CommonClass.T11.IntAsStrF(fp.MajorVer));
                sql = sql.Replace("@MinorVer ", CommonClass.T11.IntAsStrF(fp.MinorVer));
                sql = sql.Replace("@Format ", CommonClass.T11.QuotedStr(fp.Format));
                sql = sql.Replace("@TmpStr ", CommonClass.T11.QuotedStr(fp.TmpStr));
                sql = sql.Replace("@Valid ", CommonClass.T11.QuotedStr(fp.Valid.ToString()));
                return SqliteHelper2.Exec_S_Access(dbname, sql);
            }
            catch (Exception er)
            {
                // Any failure is logged with ConsoleWrite2 and reported as 0 instead of being
                // thrown.
                CommonClass.ConsoleWrite2("error:" + er.Message.ToString());
            }
            return 0;
        }
        /// <summary>
        /// 删除指定用户的指纹
        /// </summary>
        public static int Delete(string dbname, List<string> pins)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("delete from BioData ");
            // Pins are reduced to comma-joined integers by IntegerList before they are placed in
            // the IN list.
            sb.Append(String.Format("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + " in ({0}) ", IntegerList(pins)));
            // The same statement runs on both execution paths, and only the ExecuteNonQuery result
            // is returned.
            SqliteHelper2.Exec_S_Access(dbname, sb.ToString());
            return SqliteHelper2.ExecuteNonQuery(dbname, sb.ToString());
        }
        /// <summary>
        /// 清空指纹
        /// </summary>
        public static int ClearAll(string dbname)
        {
            string sql = "delete from BioData ";
            // Unlike Add and Delete, this runs only through ExecuteNonQuery, not Exec_S_Access.
            return SqliteHelper2.ExecuteNonQuery(dbname, sql);
        }

        /// <summary>
        /// Converts keys into a comma-separated list of canonical integers for an SQL IN clause.
        /// Null keys and entries that do not parse as a long are dropped; NumberStyles.Integer
        /// allows surrounding whitespace and a leading sign. For example, ["-5", "x", "42 "] gives
        /// "-5,42".
        /// </summary>
        private static string IntegerList(List<string> keys)
        {
            List<string> items = new List<string>();
            if (keys != null)
            {
                foreach (string key in keys)
                {
                    long n;
                    if (long.TryParse(key, NumberStyles.Integer, CultureInfo.InvariantCulture, out n))
                        items.Add(n.ToString(CultureInfo.InvariantCulture));
                }
            }
            return string.Join(",", items);
        }
    }
}
