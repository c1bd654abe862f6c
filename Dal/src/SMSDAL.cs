/*
 * Data access for the SMS table, with read and write methods that take a database name selecting
 * the target store. GetAll is the single query path: every read builds a where clause, passes it
 * to GetAll, and turns the rows into SMSModel objects with FillRowRecord. Add and Update fill a
 * parameter array, have CommonClass.GetSQLFromSQLlite produce the final statement text, and run it
 * with SqliteHelper2.Exec_S_Access. ManySql and ManySql2 hold a statement together with its
 * parameters.
 */
using System;
using System.Data;
using System.Text;
using System.Data.SQLite;

using Model;
using System.Collections.Generic;
using System.CodeDom.Compiler;

namespace Dal
{
    public class SMSDal
    {
        #region  BasicMethod

        /// <summary>
        /// 得到所有短息中文信息
        /// </summary>
        public static DataTable GetAll(string dbname, string sqlWhere)
        {
            // The query text depends on the ISAccess flag of the named database: the first branch
            // maps Type with nested IIf calls, the second with a CASE expression, and both return
            // the same columns.
            if (SqliteHelper2.GetDBRec(dbname).ISAccess == true)
            {
                // A clause already containing lowercase "where" is used as given, an empty one
                // stays empty, and any other text is prefixed, so "Type=253" becomes "where
                // Type=253".
                if (sqlWhere.IndexOf("where", 0) < 0)
                    sqlWhere = (String.IsNullOrEmpty(sqlWhere)) ? "" : "where " + sqlWhere;
                // TypeName is derived from Type: 253 gives Common, 254 gives User, 255 gives
                // Reserved, and any other value gives an empty string.
                string strSql = string.Format(@"
select [ID] ,[SMSId] ,[Type] , [ValidTime] ,[BeginTime] ,[UserID] ,[Content]
       ,(
 IIf( [Type] =253 ,'Common', IIf( [Type] = 254,'User', IIf( [Type] = 255,'Reserved', '' ) ) ))as TypeName
 from SMS {0};", sqlWhere);

                return SqliteHelper2.OpenRecordSet(dbname,strSql);
            }
            else
            {
                if (sqlWhere.IndexOf("where", 0) < 0)
                    sqlWhere = (String.IsNullOrEmpty(sqlWhere)) ? "" : "where " + sqlWhere;
                string strSql = string.Format(@"
select [ID] ,[SMSId] ,[Type] , [ValidTime] ,[BeginTime] ,[UserID] ,[Content]
       ,case [Type] 
          when 253 then 'Common'
          when 254 then 'User'
          when 255 then 'Reserved'
          else '' end as TypeName
 from SMS {0};", sqlWhere);

                return SqliteHelper2.OpenRecordSet(dbname, strSql);
            }
        }

        /// <summary>
        /// 从光标中得到短信内容
        /// </summary>
        public static void FillRowRecord(DataRow sdr, ref  SMSModel sms)
        {
            // A new instance is created on every call and handed back through ref, so callers that
            // add the result to a list in a loop get a distinct object per row rather than one
            // object overwritten each time.
            sms = new SMSModel();

            sms.ID = sdr["ID"].AsIntegerF();
            sms.Type = sdr["Type"].AsIntegerF();
            sms.SMSId = sdr["SMSId"].AsIntegerF();
            sms.ValidTime = sdr["ValidTime"].AsIntegerF();
            // If BeginTime cannot be converted, the error is swallowed and BeginTime keeps the
            // value a fresh SMSModel has.
            try
            {
                sms.BeginTime = Convert.ToDateTime(sdr["BeginTime"]);
            }
            catch
            { }
            sms.Content = sdr["Content"].AsstringF();
            sms.UserID = sdr["UserID"].AsstringF();
        }
       


        /// <summary>
        /// 得到所有短信列表
        /// </summary>
        public static List<SMSModel> Get(string dbname)
        {
            // An empty clause reads every row; a null table yields an empty list rather than null.
            DataTable dt = SMSDal.GetAll(dbname,"");

            
            SMSModel sms = new SMSModel();
            List<SMSModel> smslist = new List<SMSModel>();
            if (dt != null)
            {
                foreach (DataRow sdr in dt.Rows)
                {
                    FillRowRecord (sdr, ref sms);
                    smslist.Add(sms);
                }
            }
            
            return smslist;
        }


        /// <summary>
        /// Looks up records by their ID column, unlike the single-record overload and Delete, which
        /// match on SMSId.
        /// </summary>
        public static List<SMSModel> Get(string dbname, List<string> keys)
        {
            StringBuilder strSql = new StringBuilder();
            List<string> ids = new List<string>();
            // Each key goes through IntAsStrF before being joined with commas into the IN list.
            foreach (string key in keys)
            {
                ids.Add(key.IntAsStrF().ToString());
            }
            string s = string.Join(",", ids);
            strSql.Append(string.Format("  where ID in ({0}) ", s));
            List<SMSModel> smslist = new List<SMSModel>();
            DataTable dt = SMSDal.GetAll(dbname,strSql.ToString ());
            SMSModel sms = new SMSModel();

            if (dt != null)
            {
                foreach (DataRow sdr in dt.Rows)
                {
                    FillRowRecord(sdr, ref sms);
                    smslist.Add(sms);
                }
            }
         
            return smslist;
        }
        /// <summary>
        /// 根据序列号得到一条记录
        /// </summary>
        public static SMSModel Get(string dbname,int smsid)
        {
            StringBuilder strSql = new StringBuilder();
            strSql.Append("  where SMSid= " + smsid.ToString());

            DataTable dt = SMSDal.GetAll (dbname, strSql.ToString());
            SMSModel sms = new SMSModel();
            if (dt != null)
            {
                foreach (DataRow sdr in dt.Rows)
                {
                    FillRowRecord(sdr, ref sms);
                    // Returning inside the loop means later rows with the same SMSid are ignored.
                    return sms;
                }
            }



            return sms;

        }



        /// <summary>
        /// 增加一条数据
        /// </summary>
        public static int Add(string dbname, SMSModel sms)
        {

            StringBuilder strSql = new StringBuilder();
            strSql.Append("insert into SMS(");
            strSql.Append("SMSId,Type,BeginTime,ValidTime,Content,UserID");
            strSql.Append(") values (");
            strSql.Append("@SMSId,@Type,@BeginTime,@ValidTime,@Content,@UserID");
            strSql.Append(") ");


            // BeginTime is formatted by SqlAccessSqlDatetime for the named database, and the text
            // fields pass through QuotedStr before being placed in parameters.
            SQLiteParameter[] parameters = {
					new SQLiteParameter("@SMSId",sms.SMSId.AsIntegerF()),
					new SQLiteParameter("@Type",sms.Type.AsIntegerF()),
					new SQLiteParameter("@BeginTime",SqliteHelper2.SqlAccessSqlDatetime(dbname,sms.BeginTime)),
					new SQLiteParameter("@ValidTime",sms.ValidTime.AsIntegerF()),
					new SQLiteParameter("@Content",sms.Content.QuotedStr()),
					new SQLiteParameter("@UserID",sms.UserID.QuotedStr())};
                                           
            // The template and parameters become one statement string, and that string is what
            // gets executed; the return value of Exec_S_Access is passed back unchanged.
            string s =  CommonClass. GetSQLFromSQLlite(strSql.ToString(), parameters);
            return SqliteHelper2.Exec_S_Access( dbname,s.ToString ());
        }

        /// <summary>
        /// 更新一条数据
        /// </summary>
        public static int Update(string dbname, SMSModel sms)
        {
            StringBuilder strSql = new StringBuilder();
            strSql.Append("update SMS set ");
            strSql.Append("Type=@type,BeginTime=@begintime,");
            strSql.Append("ValidTime=@validtime,Content=@content,UserID=@userid ");
            // The row to change is chosen by SMSId, so SMSId itself is never updated here.
            strSql.Append("where SMSId=@smsid");

            SQLiteParameter[] parameters = {
					new SQLiteParameter("@SMSId",sms.SMSId.AsIntegerF()),
					new SQLiteParameter("@Type",sms.Type.AsIntegerF()),
					new SQLiteParameter("@BeginTime",SqliteHelper2.SqlAccessSqlDatetime(dbname,sms.BeginTime)),
					new SQLiteParameter("@ValidTime",sms.ValidTime.AsIntegerF()),
					new SQLiteParameter("@Content",sms.Content.QuotedStr()),
					new SQLiteParameter("@UserID",sms.UserID.QuotedStr())};

            string s = CommonClass.GetSQLFromSQLlite(strSql.ToString(), parameters);
            return SqliteHelper2.Exec_S_Access (dbname, s.ToString());
           
        }




        /// <summary>
        /// 删除相应短信
        /// </summary>
        public static int Delete(string dbname, List<string> keys)
        {
            string strSql = "";
            // One delete statement per key is appended, each ending in a semicolon, so all
            // deletions go to Exec_S_Access in a single call.
            for ( int i = 0;i <keys.Count;i++)
            {

                strSql += "delete from SMS where SMSId  = " + keys[i].IntAsStrF() + ";";
            };
            return SqliteHelper2.Exec_S_Access(dbname, strSql);
        }

                #endregion  BasicMethod


        /// <summary>
        /// 清空短信
        /// </summary>
        public static int ClearAll(string dbname)
        {
            // Without a where clause every row in SMS is removed.
            string strSql = "delete from SMS ";
            return SqliteHelper2.Exec_S_Access(dbname, strSql);
        }

    }

    /// <summary>
    /// 用于批量操作的类
    /// </summary>
    public class ManySql
    {
        private string _sql = string.Empty;
        private SQLiteParameter[] _paras = null;
        public string Sql
        {
            set { _sql = value; }
            get { return _sql; }
        }
        public SQLiteParameter[] Paras
        {
            get { return _paras; }
            set { _paras = value; }
        }

        public ManySql(string sql, SQLiteParameter[] paras)
        {
            _sql = sql;
            _paras = paras;
        }
    }


    /// <summary>
    /// Holds the same pair as ManySql, with the statement text exposed through sSql instead of Sql.
    /// </summary>
    public class ManySql2
    {
        private string _sSql = string.Empty;
        private SQLiteParameter[] _paras = null;
        public string sSql
        {
            set { _sSql = value; }
            get { return _sSql; }
        }
        public SQLiteParameter[] Paras
        {
            get { return _paras; }
            set { _paras = value; }
        }

        public ManySql2(string sql, SQLiteParameter[] paras)
        {
            _sSql = sql;
            _paras = paras;
        }
    }
}
