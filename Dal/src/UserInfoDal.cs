/*
 * Stores, loads and removes user records in the UserInfo table, along with the biometric rows tied
 * to them, by passing SQL text to SqliteHelper2. Inserts go through AddAccess, which fills
 * placeholders with quoted values; Update deletes the row with the user's ID and inserts it again
 * through AddAccess. The readers copy columns into UserInfoModel objects and turn an IDCard of
 * "Vice" into "0", as the insert path does. The delete methods each send one batch of
 * semicolon-separated statements that clears dependent tables before UserInfo. GetAll returns a
 * DataTable with per-user template counts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using Model;
using Utils;
using Dal;
namespace Dal
{
    public class UserInfoDal 
    { 
        /// <summary>
        /// Delegates straight to AddAccess, so both give the same result and set user.ID the same
        /// way.
        /// </summary>
        public  static  int Add(string dbname, UserInfoModel user)
        {
            return AddAccess(dbname, user);
            
           
        }

        /// <summary>
        /// An ID of 0 means unassigned: the next ID from the table is written into user.ID before
        /// the insert, so the caller sees it. Returns the helper's result, or 0 after logging the
        /// SQL when anything throws.
        /// </summary>
        public static int AddAccess(string dbname, UserInfoModel user)
        {
            string sql = "";
            try
            {
                if (user.ID == 0)
                    user.ID = CommonClass.T11.AsIntegerF (SqliteHelper2.GetNextID(dbname, "UserInfo", "Id", ""));
                sql = "insert into UserInfo([Id],DevSN,PIN,UserName,Passwd,IDCard,Grp,TZ,Pri,StartTime,"
                       + "EndTime,[Disable],[Verify],AccessLevelID) values "
                       + "(@id,@DevSN,@PIN,@UserName,@Passwd,@IDCard,@Grp,@TZ,@Pri,@StartTime,@EndTime,@Disable,@Verify,@AccessLevelID) ";

                
                // The readers below apply the same mapping, so rows stored by other paths with
                // "Vice" also come back as "0".
                if (user.IDCard == "Vice")
                    user.IDCard = "0";

                // string.Replace is case-sensitive, so the lowercase @id does not touch the
                // @IDCard placeholder. String columns go through QuotedStr, and the integer
                // columns go through IntAsStrF without quotes.
                sql = sql.Replace("@id", user.ID.ToString());
                sql = sql.Replace("@DevSN", CommonClass.T11.QuotedStr(user.DevSN));
                sql = sql.Replace("@PIN",CommonClass.T11.QuotedStr (user.PIN ));
                sql = sql.Replace("@UserName", CommonClass.T11.QuotedStr(user.UserName));
                sql = sql.Replace("@Pri", CommonClass.T11.QuotedStr(user.Pri));
                sql = sql.Replace("@Passwd", CommonClass.T11.QuotedStr(user.Passwd));
                sql = sql.Replace("@IDCard", CommonClass.T11.QuotedStr(user.IDCard));
                sql = sql.Replace("@Grp", CommonClass.T11.QuotedStr(user.Grp));
                sql = sql.Replace("@TZ", CommonClass.T11.QuotedStr(user.TZ));
                sql = sql.Replace("@EndTime", CommonClass.T11.QuotedStr(user.EndTime));
                sql = sql.Replace("@StartTime", CommonClass.T11.QuotedStr(user.StartTime));
                sql = sql.Replace("@Disable", CommonClass.T11.IntAsStrF(user.Disable));
                sql = sql.Replace("@Verify", CommonClass.T11.IntAsStrF(user.Verify));
                sql = sql.Replace("@AccessLevelID", CommonClass.T11.IntAsStrF(user.AccessLevelID));

                int ret = SqliteHelper2.Exec_S_Access(dbname, sql);
                return ret;
            }
            catch (Exception ex)
            {
                CommonClass.ConsoleWrite2(sql);
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
                return 0;
            }
        }


        /// <summary>
        /// Delete followed by insert keeps the row's ID when user.ID is nonzero. With an ID of 0,
        /// the delete matches on 0 and AddAccess then assigns a new ID. The value returned is
        /// AddAccess's result.
        /// </summary>
        public static int Update(string dbname, UserInfoModel user,bool isUpload = false)
        {            
            int result =SqliteHelper2.Exec_S_Access(dbname,"delete from UserInfo where [ID]= "+CommonClass.T11.AsstringF( user.ID));
            return AddAccess(dbname, user);
            
        }

   
        /// <summary>
        /// First tries a lookup with PIN wrapped by GetIntSQLFun. If that gives no table or no row,
        /// it falls back to a plain comparison on [PIN]. Only the first matching row is used, and
        /// null is returned when both lookups find nothing.
        /// </summary>
        public static UserInfoModel Get(string dbname, string pin)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("select * ");
            sb.Append("  from UserInfo ");
            sb.Append("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + " =  " + CommonClass.T11.QuotedStr(pin));
            UserInfoModel user = new UserInfoModel();
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            
            // A null table skips straight to the second query, just as an empty one does.
            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    user.ID =CommonClass.T11.AsIntegerF(row["ID"]);
                    user.PIN = CommonClass.T11.AsstringF(row["PIN"]);
                    user.UserName = CommonClass.T11.AsstringF(row["UserName"]);
                    user.Passwd = CommonClass.T11.AsstringF(row["Passwd"]);
                    user.IDCard =  CommonClass.T11.AsstringF(row["IDCard"]);
                    // EndTime is read back here, so a user loaded and then saved through Update
                    // keeps its stored EndTime.
                    user.EndTime = CommonClass.T11.AsstringF(row["EndTime"]);
                    user.Grp = CommonClass.T11.AsstringF(row["Grp"]);
                    user.TZ = CommonClass.T11.AsstringF(row["TZ"]);

                    user.Pri = CommonClass.T11.AsstringF(row["Pri"]);
                    user.DevSN =  CommonClass.T11.AsstringF(row["DevSN"]);
                    user.StartTime =  CommonClass.T11.AsstringF(row["StartTime"]);                    
                    user.Disable = CommonClass.T11.AsIntegerF(row["Disable"]);
                    user.Verify = CommonClass.T11.AsIntegerF(row["Verify"]);
                    user.AccessLevelID = CommonClass.T11.AsIntegerF(row["AccessLevelID"]);

                    // The same "Vice" to "0" mapping as on insert, applied to whatever is stored.
                    if (user.IDCard == "Vice")
                        user.IDCard = "0";
                    return user;
                }
            


            }
            // The same user object is reused. It was only filled when a row was found, and that
            // case has already returned.
            sb = new StringBuilder();
            sb.Append("select * ");
            sb.Append("  from UserInfo ");
            sb.Append("  where [PIN] =  " + CommonClass.T11.QuotedStr(pin));
            dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            
            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    user.ID =CommonClass.T11.AsIntegerF(row["ID"]);
                    user.PIN = CommonClass.T11.AsstringF(row["PIN"]);
                    user.UserName = CommonClass.T11.AsstringF(row["UserName"]);
                    user.Passwd = CommonClass.T11.AsstringF(row["Passwd"]);
                    user.IDCard =  CommonClass.T11.AsstringF(row["IDCard"]);
                    user.EndTime = CommonClass.T11.AsstringF(row["EndTime"]);
                    user.Grp = CommonClass.T11.AsstringF(row["Grp"]);
                    user.TZ = CommonClass.T11.AsstringF(row["TZ"]);

                    user.Pri = CommonClass.T11.AsstringF(row["Pri"]);
                    user.DevSN =  CommonClass.T11.AsstringF(row["DevSN"]);
                    user.StartTime =  CommonClass.T11.AsstringF(row["StartTime"]);                    
                    user.Disable = CommonClass.T11.AsIntegerF(row["Disable"]);
                    user.Verify = CommonClass.T11.AsIntegerF(row["Verify"]);
                    user.AccessLevelID = CommonClass.T11.AsIntegerF(row["AccessLevelID"]);

                    if (user.IDCard == "Vice")
                        user.IDCard = "0";
                    return user;
                }
            

            }
            return null;
        }

        /// <summary>
        /// Selects users whose PIN, wrapped by GetIntSQLFun, is in the list built by
        /// Tools.UnionString. PINs with no row are simply absent from the result, and a null table
        /// gives an empty list.
        /// </summary>
        public static List<UserInfoModel> Get(string dbname, List<string> pins)
        {

            for (int i = 0; i < pins.Count; i++)
            {
                pins[i] = pins[i];
            }

            StringBuilder sb = new StringBuilder();
            string strpins = Tools.UnionString(pins);
            sb.Append("select * ");
            sb.Append("  from UserInfo ");
            sb.Append(string.Format("  where "+SqliteHelper2.GetIntSQLFun(dbname, "PIN")+" in ({0}) ", strpins));

            List<UserInfoModel> list = new List<UserInfoModel>();
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    UserInfoModel user = new UserInfoModel();
                    user.ID =CommonClass.T11.AsIntegerF(row["ID"]);
                    user.PIN = CommonClass.T11.AsstringF(row["PIN"]);
                    user.UserName = CommonClass.T11.AsstringF(row["UserName"]);
                    user.Passwd = CommonClass.T11.AsstringF(row["Passwd"]);
                    user.IDCard = CommonClass.T11.AsstringF(row["IDCard"]);
                    user.Grp = CommonClass.T11.AsstringF(row["Grp"]);
                    user.TZ = CommonClass.T11.AsstringF(row["TZ"]);

                    user.Pri = CommonClass.T11.AsstringF(row["Pri"]);
                    user.DevSN = CommonClass.T11.AsstringF(row["DevSN"]);
                    user.StartTime = CommonClass.T11.AsstringF(row["StartTime"]);
                    user.Disable = CommonClass.T11.AsIntegerF(row["Disable"]);
                    user.Verify = CommonClass.T11.AsIntegerF(row["Verify"]);
                    user.AccessLevelID = CommonClass.T11.AsIntegerF(row["AccessLevelID"]);
                    if (user.IDCard == "Vice")
                        user.IDCard = "0";
                    list.Add(user);
                    // DoEvents lets the Windows Forms message loop run between rows, so the UI
                    // keeps responding while a large table is copied. It also means other event
                    // handlers can run in the middle of this loop.
                    System.Windows.Forms.Application.DoEvents();
                }
                return list;
            }
            else
                return list;
        }
        /// <summary>
        /// Orders users by PIN passed through GetCurrencySQLFun. If that query returns no table,
        /// the users are read again without ordering.
        /// </summary>
        public static List<UserInfoModel> Get(string dbname)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("select * ");
            sb.Append("  from UserInfo ");
            sb.Append(" order by " + SqliteHelper2.GetCurrencySQLFun(dbname, "PIN"));

            List<UserInfoModel> list = new List<UserInfoModel>();
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
           
            // Only a null table triggers the retry. An empty table falls through and gives an
            // empty list.
            if (dt==null)
            { 
                sb = new StringBuilder();
                sb.Append("select * ");
                sb.Append("  from UserInfo ");
                dt = SqliteHelper2.OpenRecordSet(dbname, sb.ToString());
            }
            
            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    UserInfoModel user = new UserInfoModel();
                    user.ID =CommonClass.T11.AsIntegerF(row["ID"]);
                    user.PIN = CommonClass.T11.AsstringF(row["PIN"]);
                    user.UserName = CommonClass.T11.AsstringF(row["UserName"]);
                    user.Passwd = CommonClass.T11.AsstringF(row["Passwd"]);
                    user.IDCard =  CommonClass.T11.AsstringF(row["IDCard"]);
                    user.Grp = CommonClass.T11.AsstringF(row["Grp"]);
                    user.TZ = CommonClass.T11.AsstringF(row["TZ"]);

                    user.Pri =CommonClass.T11.AsstringF( row["Pri"]);
                    user.DevSN =  CommonClass.T11.AsstringF(row["DevSN"]);
                    user.StartTime =  CommonClass.T11.AsstringF(row["StartTime"]);
                    user.Disable = CommonClass.T11.AsIntegerF(row["Disable"]);
                    user.Verify = CommonClass.T11.AsIntegerF(row["Verify"]);
                    user.AccessLevelID = CommonClass.T11.AsIntegerF(row["AccessLevelID"]);

                    if (user.IDCard == "Vice")
                        user.IDCard = "0";
                    list.Add(user);
                    System.Windows.Forms.Application.DoEvents();
                }

                return list;
            }
            else
                return list;
        }


        /// <summary>
        /// Builds one batch: for each table, one delete per PIN, with the biometric temp tables
        /// first and UserInfo last. The whole batch goes to the helper in a single call, and its
        /// return value is passed back. An empty list yields an empty statement.
        /// </summary>
        public static int Delete(string dbname, List<string> pins)
        {
            string sql = "";
            for (int i = 0; i < pins.Count; i++)
            {
                sql = sql + "delete from TmpBioData where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  = " + CommonClass.T11.QuotedStr(pins[i]) + ";";
            }


            for (int i = 0; i < pins.Count; i++)
            {
                sql = sql + "delete from TmpFP where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  = " + CommonClass.T11.QuotedStr(pins[i]) + ";";
            }

            for (int i = 0; i < pins.Count; i++)
            {
                sql = sql + "delete from TmpFace where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  = " + CommonClass.T11.QuotedStr(pins[i]) + ";";
            }
            for (int i = 0; i < pins.Count; i++)
            {
                sql = sql + "delete from TmpFvein where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  = " + CommonClass.T11.QuotedStr(pins[i]) + ";";
            }



            for (int i = 0; i < pins.Count; i++)
            {
                sql = sql + "delete from TmpUserPic where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  = " + CommonClass.T11.QuotedStr(pins[i]) + ";";
            }


            for (int i = 0; i < pins.Count; i++)
            {
                sql = sql + "delete from TmpBioPhoto where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  = " + CommonClass.T11.QuotedStr(pins[i]) + ";";
            }

            for (int i = 0; i < pins.Count; i++)
            {
                sql = sql + "delete from UserInfo where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  = " + CommonClass.T11.QuotedStr(pins[i]) + ";";
            }

            return SqliteHelper2.Exec_S_Access(dbname, sql);
        }

        /// <summary>
        /// For each ID the three template tables are cleared first, because their subqueries find
        /// the PIN through UserInfo by that ID. If the UserInfo row were removed first, those
        /// subqueries would match nothing and the templates would remain.
        /// </summary>
        public static int Deleteids(string dbname, List<string> ids)
        {
            string sql = "";

            for (int i = 0; i < ids.Count; i++)
            {
                 sql = sql + "delete from  FPVer10 where [Pin] in "+
                     " (select [Pin] from UserInfo "+
                     " where [ID]  = " + CommonClass.T11.IntAsStrF(ids[i]) + ");";


                 sql = sql + "delete from  FPVer9 where [Pin] in " +
                     " (select [Pin] from UserInfo " +
                     " where [ID]  = " + CommonClass.T11.IntAsStrF(ids[i]) + ");";

                 sql = sql + "delete from  [Face] where [Pin] in " +
                " (select [Pin] from UserInfo " +
                " where [ID]  = " + CommonClass.T11.IntAsStrF(ids[i]) + ");";

                 sql = sql + "delete from UserInfo where [ID]  = " + CommonClass.T11.IntAsStrF(ids[i]) + ";";
            }
            return SqliteHelper2.Exec_S_Access(dbname, sql);

        }
        /// <summary>
        /// Only UserInfo is emptied. The biometric tables that the other delete methods clear are
        /// left as they are.
        /// </summary>
        public static int ClearAll(string dbname)
        {
            string sql = "delete from UserInfo";

            int ret = SqliteHelper2.Exec_S_Access(dbname, sql.ToString());
            return ret;
        }


        /// <summary>
        /// This returns each user with template counts per kind, plus the access level name. The
        /// same text serves Access and SQLite.
        /// pins takes priority over deviceid, and an empty value for both returns all users.
        /// </summary>
        public System.Data.DataTable GetAll(string dbname, string pins = "", string deviceid = "")
        {
            // The join starts from the distinct PINs, so each UserInfo row sharing a PIN gets its
            // own result row with the same counts. The AccessLevel left join keeps users with no
            // matching level and gives them a null AccessLevel. The where (1=1) clause lets each
            // filter below start with "and".
            StringBuilder strSql = new StringBuilder();
            // Each count comes from its own subquery, so the rows of one biometric table do
            // not multiply another's. FP9Count appears twice in the select list.
            strSql.Append(@"
SELECT u2.FP9Count,
u2.FP10Count,
u2.FP9Count,
u2.FP12Count,
u2.FaceCount,
u2.BioPhotoCount,
u2.PalmCount,
u2.BIODATACount2,a.name as AccessLevel,u.*
from 
((
sELECT p.pin,
((select count(*) from TmpFP where TmpFP.PIN = p.PIN and TmpFP.MajorVer='9') +
(select count(*) from FPVer9 where FPVer9.PIN = p.PIN and FPVer9.id >= 0)) as FP9Count,
((select count(*) from TmpFP where TmpFP.PIN = p.PIN and TmpFP.MajorVer='10') +
(select count(*) from FPVer10 where FPVer10.PIN = p.PIN and FPVer10.id >= 0)) as FP10Count,
(select count(*) from TmpFP where TmpFP.PIN = p.PIN and TmpFP.MajorVer='12') as FP12Count ,
  ((select count(*) from TmpFace where TmpFace.PIN = p.PIN and TmpFace.id >= 0) +
    (select count(*) from Face where Face.PIN = p.PIN and Face.id >= 0)) as FaceCount,
  (select count(*) from TmpBioData where TmpBioData.PIN = p.PIN and TmpBioData.[type]='9') as BioPhotoCount ,
  (select count(*) from TmpBioData where TmpBioData.PIN = p.PIN and TmpBioData.[type]='8') as PalmCount ,
  (select count(*) from [BIODATA] where BIODATA.PIN = p.PIN and BIODATA.id >= 0) as BIODATACount2
  
  FROM (select distinct PIN from UserInfo) as p
) as u2 left join UserInfo as u 
on (u.PIN = u2.PIN ) )
LEFT JOIN 
  AccessLevel  as a on (u.accesslevelid=a.id ) 
 where (1=1)
");



              // pins may mix quoted and bare values separated by commas. QuotePinList rebuilds
              // them before they go into the IN list.
              if (!string.IsNullOrEmpty(pins))
              {
                  // The PIN column is wrapped by GetIntSQLFun as in Get, so matching follows that
                  // function's result rather than the raw column.
                  strSql.Append(" and " + SqliteHelper2.GetIntSQLFun(dbname,"u.[PIN]") + "in (" + QuotePinList(pins) + ")");
              }
              else
              {
                  if (!string.IsNullOrEmpty(deviceid))
                  {
                      // The device filter applies only when pins is empty.
                      strSql.Append("  and u.DevSN=" + CommonClass.T11.QuotedStr(deviceid));
                  }
              }
             
              strSql.Append("  ORDER BY u.pin ");

            return SqliteHelper2.OpenRecordSet(dbname, strSql.ToString());

        }

        /// <summary>
        /// Normalizes a comma-separated PIN list. Each part is trimmed. A part wrapped in single
        /// quotes is unwrapped, its doubled quotes become single, and it is quoted again with
        /// QuotedStr. A bare part that parses as a long is emitted as that number; any other part
        /// is quoted. Example: "12, 007, 'ab'" gives 12, 7 and QuotedStr("ab").
        /// </summary>
        private static string QuotePinList(string pins)
        {
            List<string> items = new List<string>();
            foreach (string part in pins.Split(','))
            {
                string item = part.Trim();
                // Requiring a length of at least 2 means a lone quote character is handled as a
                // bare value and quoted, not unwrapped.
                if (item.Length >= 2 && item.StartsWith("'") && item.EndsWith("'"))
                {
                    items.Add(CommonClass.T11.QuotedStr(item.Substring(1, item.Length - 2).Replace("''", "'")));
                }
                else
                {
                    long number;
                    items.Add(long.TryParse(item, out number) ? number.ToString() : CommonClass.T11.QuotedStr(item));
                }
            }
            return string.Join(",", items);
        }


        
    }
}
