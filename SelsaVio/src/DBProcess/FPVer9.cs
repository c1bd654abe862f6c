/*
 * Defines a record model with defaulted properties, static data-access methods for the FPVer10
 * table in a database named by dbname, and a holder that pairs SQL text with SQLite parameters.
 * Reads build a select, get a DataTable from SqliteHelper2.OpenRecordSet, and copy each row into a
 * new FPVer10Model. Writes build SQL strings and return the integer result of
 * SqliteHelper2.Exec_S_Access. Key lists go through JoinIntegerKeys before they are put into an in
 * clause.
 */
using System.Collections.Generic;

namespace Model
{
    public class FPVer9Model
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        public FPVer9Model()
        {
            // These defaults mean a new instance already has Version "FPVer9", Valid "1", PIN "1",
            // FID "0", DevSN "0", Size and Reserved 0, and an empty TmpStr. ID is not set here, so
            // it starts at 0.
            _version = "FPVer9";
            _valid = "1";
            _size = 0;
            _tmpstr = "";
            _pin = "1";
            _reserved = 0;
            _fid = "0";
            _devsn = "0";
        }

        private int _id;
        /// <summary>
        /// ID
        /// </summary>
        public int ID
        {
            set { _id = value; }
            get { return _id; }
        }

        private string _pin;
        /// <summary>
        /// PIN
        /// </summary>
        public string PIN
        {
            set { _pin = value; }
            get { return _pin; }
        }
        
        private string _fid;
        /// <summary>
        /// FID
        /// </summary>
        public string FID
        {
            set { _fid = value; }
            get { return _fid; }
        }

        private int _size;
        /// <summary>
        /// SIZE
        /// </summary>
        public int Size
        {
            set { _size = value; }
            get { return _size; }
        }

        private string _valid;
        /// <summary>
        /// VALID
        /// </summary>
        public string Valid
        {
            set { _valid = value; }
            get { return _valid; }
        }

        private string _tmpstr;
        /// <summary>
        /// TMPSTR
        /// </summary>
        public string TmpStr
        {
            set { _tmpstr = value; }
            get { return _tmpstr; }
        }

        private string _version;
        /// <summary>
        /// VERSION
        /// </summary>
        public string Version
        {
            set { _version = value; }
            get { return _version; }
        }

        private int _reserved;
        /// <summary>
        /// Reserved
        /// </summary>
        public int Reserved
        {
            set { _reserved = value; }
            get { return _reserved; }
        }

        private string _devsn;
        /// <summary>
        /// DevSN
        /// </summary>
        public string DevSN
        {
            set { _devsn = value; }
            get { return _devsn; }
        }
    }

}

namespace Dal
{
    using Model;

    public class FPVer10Dal
    {
        /// <summary>
        /// Reads every row of FPVer10 with no filter. Columns are read by name, so the table must
        /// have ID, PIN, FID, Size, Valid, TmpStr, Version and Reserved, or the DataRow indexer
        /// throws.
        /// </summary>
        public static List<FPVer10Model> Get(string dbname)
        {
            System.Text.StringBuilder strSql = new System.Text.StringBuilder();
            strSql.Append("select * ");
            strSql.Append("  from FPVer10 ");

            List<FPVer10Model> lstFp10 = new List<FPVer10Model>();

            System.Data.DataTable dt = SqliteHelper2.OpenRecordSet(dbname, strSql.ToString());

            // A null DataTable is treated as no rows, so the caller gets an empty list, not null.
            if (dt != null)
            {
                foreach (System.Data.DataRow re in dt.Rows)
                {
                    FPVer10Model fp = new FPVer10Model();
                    {
                        fp.ID = CommonClass.T11.AsIntegerF(re["ID"]);
                        fp.PIN = CommonClass.T11.AsstringF(re["PIN"]);
                        fp.FID = CommonClass.T11.AsstringF(re["FID"]);
                        fp.Size = CommonClass.T11.AsIntegerF(re["Size"]);
                        fp.Valid = CommonClass.T11.AsstringF(re["Valid"]);
                        fp.TmpStr = CommonClass.T11.AsstringF(re["TmpStr"]);
                        fp.Version = CommonClass.T11.AsstringF(re["Version"]);
                        fp.Reserved = CommonClass.T11.AsIntegerF(re["Reserved"]);
                        lstFp10.Add(fp);
                    }
                    // Pumps the Windows Forms message queue after each row, so a UI thread running
                    // this stays responsive during long reads. It also lets other UI events run in
                    // the middle of the loop.
                    System.Windows.Forms.Application.DoEvents();
                }
                return lstFp10;
            }
            else
                return lstFp10;
        }
        /// <summary>
        /// Filters by ID when method is "ID", or by the PIN expression from GetIntSQLFun when it is
        /// "PIN". Any other method string adds no where clause, so every row comes back. For keys
        /// {"3","x","7"} the clause becomes in (3,7).
        /// </summary>
        public static List<FPVer10Model> Get(string dbname, List<string> keys, string method)
        {
            System.Text.StringBuilder strSql = new System.Text.StringBuilder();
            string sIDs = JoinIntegerKeys(keys);
            strSql.Append("select * ");
            strSql.Append("  from FPVer10 ");
            if (method == "ID")
            {
                strSql.Append(string.Format("  where ID in ({0}) ", sIDs));
            }
            else if (method == "PIN")
            {
                strSql.Append(string.Format("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + " in ({0}) ", sIDs));
            }

            List<FPVer10Model> lstFp10 = new List<FPVer10Model>();

            System.Data.DataTable dt = SqliteHelper2.OpenRecordSet(dbname, strSql.ToString());

            if (dt != null)
            {
                foreach (System.Data.DataRow re in dt.Rows)
                {
                    FPVer10Model fp = new FPVer10Model();
                    {
                        fp.ID = CommonClass.T11.AsIntegerF(re["ID"]);
                        fp.PIN = CommonClass.T11.AsstringF(re["PIN"]);
                        fp.FID = CommonClass.T11.AsstringF(re["FID"]);
                        fp.Size = CommonClass.T11.AsIntegerF(re["Size"]);
                        fp.Valid = CommonClass.T11.AsstringF(re["Valid"]);
                        fp.TmpStr = CommonClass.T11.AsstringF(re["TmpStr"]);
                        fp.Version = CommonClass.T11.AsstringF(re["Version"]);
                        fp.Reserved = CommonClass.T11.AsIntegerF(re["Reserved"]);
                        lstFp10.Add(fp);
                    }
                    System.Windows.Forms.Application.DoEvents();
                }
                return lstFp10;
            }
            else
                return lstFp10;
        }
        /// <summary>
        /// Counts rows whose PIN equals userid read as an integer. A userid that is not a whole
        /// number, such as "A12", returns 0 without a query. A null table or one with no rows also
        /// gives 0.
        /// </summary>
        public static int GetUser10FPCountFromDB(string dbname, string userid)
        {
            long pin;
            if (!long.TryParse(userid, out pin))
                return 0;

            System.Text.StringBuilder strSql = new System.Text.StringBuilder();
            strSql.Append("select count(*) from FPVer10");
            // The parsed long is what gets formatted into the SQL, so only digits reach the
            // statement. For example, userid "0042" becomes 42.
            strSql.Append(string.Format("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "={0}", pin));

            System.Data.DataTable dt = SqliteHelper2.OpenRecordSet(dbname, strSql.ToString());

            if (dt != null)
            {
                foreach (System.Data.DataRow re in dt.Rows)
                {
                    // Only the first row's first column is read; a count query yields a single
                    // row.
                    return CommonClass.T11.AsIntegerF(re[0]);
                }
            }

            return 0;
        }
        /// <summary>
        /// Replaces rather than duplicates: any row with the same PIN and FID is deleted first,
        /// then the model is inserted. Only the insert's result is returned to the caller.
        /// </summary>
        public static int Add(string dbname, FPVer10Model fp)
        {
            int result = SqliteHelper2.Exec_S_Access(dbname, @"delete from [FPVer10] where ( [PIN]= " + CommonClass.T11.QuotedStr(CommonClass.T11.AsstringF(fp.PIN)) + ") and( FID =" + CommonClass.T11.QuotedStr(CommonClass.T11.AsstringF(fp.FID)) + ")");
            int result3 = AddAccess(dbname, fp);
            return result3;
        }
        public static int AddAccess(string dbname, FPVer10Model fp)
        {
            try
            {
                // Placeholders are filled by text replacement, not bound as parameters. Numeric
                // fields go through IntAsStrF and string fields through QuotedStr before being
                // spliced in. Each placeholder name appears once and none is a prefix of another.
                string sql =
                    @"insert into FPVer10([ID],[PIN],[FID],[Size],[Valid],[TmpStr],[Version],[Reserved]) values (@id,@PIN,@FID,@Size,@Valid,@TmpStr,@Version,@Reserved) ";
                sql = sql.Replace("@id", CommonClass.T11.IntAsStrF(fp.ID));
                sql = sql.Replace("@PIN", CommonClass.T11.QuotedStr(fp.PIN));
                sql = sql.Replace("@FID", CommonClass.T11.QuotedStr(fp.FID));
                sql = sql.Replace("@Size", CommonClass.T11.IntAsStrF(fp.Size));
                sql = sql.Replace("@Valid", CommonClass.T11.QuotedStr(fp.Valid));
                sql = sql.Replace("@TmpStr", CommonClass.T11.QuotedStr(fp.TmpStr));
                sql = sql.Replace("@Version", CommonClass.T11.QuotedStr(fp.Version));
                sql = sql.Replace("@Reserved", CommonClass.T11.IntAsStrF(fp.Reserved));
                int iResult = 0;

                iResult = SqliteHelper2.Exec_S_Access(dbname, sql);

                return iResult;
            }
            catch (System.Exception ex)
            {
                // Any exception while building or running the insert is written out, and the
                // method then falls through to return 0.
                CommonClass.ConsoleWrite("error:" + ex.Message.ToString());
            }
            return 0;
        }

        /// <summary>
        /// Deletes all rows whose PIN expression is in the given list. Non-integer entries are
        /// dropped first, so pins {"10","abc"} delete only rows for PIN 10.
        /// </summary>
        public static int Delete(string dbname, List<string> pins)
        {
            System.Text.StringBuilder strSql = new System.Text.StringBuilder();
            strSql.Append("delete from FPVer10 ");
            strSql.Append(string.Format("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + " in ({0}) ", JoinIntegerKeys(pins)));

            return SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }
        /// <summary>
        /// Keeps only entries that parse as a 64-bit integer under invariant culture and writes
        /// them back in invariant form. With NumberStyles.Integer, " 12" becomes "12" and "+5"
        /// becomes "5". Values like "1.5" or numbers beyond the long range are skipped, and a null
        /// list adds nothing.
        /// </summary>
        private static string JoinIntegerKeys(List<string> keys)
        {
            List<string> parts = new List<string>();
            if (keys != null)
            {
                foreach (string key in keys)
                {
                    long value;
                    if (long.TryParse(key, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, out value))
                        parts.Add(value.ToString(System.Globalization.CultureInfo.InvariantCulture));
                }
            }
            return string.Join(",", parts);
        }
        /// <summary>
        /// Removes every row of FPVer10 with no condition and returns the Exec_S_Access result.
        /// </summary>
        public static int ClearAll(string dbname)
        {
            string sql =
                @"delete from FPVer10 ";
            return SqliteHelper2.Exec_S_Access(dbname, sql);
        }
    }

}

namespace SelsaVio.DBProcess
{
    /// <summary>
    /// Pairs one SQL statement with its SQLite parameter array. The constructor sets both together;
    /// the field initialisers supply an empty string and null until then.
    /// </summary>
    public class ManySql
    {
        public string sSql
        {
            get { return _sSql; }
            set { _sSql = value; }
        }
        public System.Data.SQLite.SQLiteParameter[] Paras
        {
            get { return _paras; }
            set { _paras = value; }
        }

        private string _sSql = string.Empty;
        private System.Data.SQLite.SQLiteParameter[] _paras = null;

        public ManySql(string sql, System.Data.SQLite.SQLiteParameter[] paras)
        {
            _sSql = sql;
            _paras = paras;
        }
    }
}
