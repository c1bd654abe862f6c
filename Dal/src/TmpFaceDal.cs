/*
 * Reads and writes rows of the Face table through SqliteHelper2, mapping each row to a
 * TmpFaceModel. Statements are built as text, with keys joined by Tools.UnionString and values
 * quoted by QuotedStr or formatted with IntAsStrF. Add replaces any row with the same PIN and FID
 * by deleting it before calling the static AddAccess.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Model;
using Utils;
using System.Data;
using System.Windows.Forms;
namespace Dal
{
   public  class TmpFaceDal
    {
        /// <summary>
        /// Loads faces whose ID or PIN is in keys, chosen by method; any method other than "ID" or
        /// "PIN" adds no where clause and so returns every row.
        /// </summary>
        public List<TmpFaceModel> Get( string dbname,List<string> keys, string method="PIN") {
            StringBuilder sbSQL = new StringBuilder();
            string sqljoin = Tools.UnionString(keys);
            sbSQL.Append("select * ");
            sbSQL.Append("  from Face ");
            if (method == "ID")
            {
                sbSQL.Append(string.Format("  where ID in ({0}) ", sqljoin));
            }
            else if (method == "PIN") 
            {
                // The PIN column is wrapped in the expression returned by GetIntSQLFun before the
                // IN comparison, rather than compared as stored.
                sbSQL.Append(string.Format("  where " + SqliteHelper2.GetIntSQLFun(dbname, "PIN") + "  in ({0}) ", sqljoin));
            }
            List<TmpFaceModel> list = new List<TmpFaceModel>();
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sbSQL.ToString());
            // When the query returns null, an empty list is returned instead of null.
            if (dt != null)
            {   
                foreach (DataRow dr in dt.Rows)
                {
                    TmpFaceModel model = new TmpFaceModel();
                    model.ID = dr["ID"].AsIntegerF();
                    model.Pin = dr["PIN"].AsstringF();
                    model.Fid = dr["FID"].AsstringF();
                    model.Size = dr["Size"].AsIntegerF();
                    model.Valid = dr["Valid"].AsstringF();
                    model.Tmp = dr["TmpStr"].AsstringF();
                    model.Ver = dr["Version"].AsstringF();
                    model.Reserved = dr["Reserved"].AsIntegerF();
                    list.Add(model);
                    // Lets the Windows Forms message loop run between rows, so the UI keeps
                    // responding while a large result is mapped.
                    Application.DoEvents();
                }
                return list;
            }
            else 
            return list;
        }

    /// <param name="pin">不区分大小写;</param>
         /// <param name="ver">不区分大小写;</param>
        public int GetCount(string dbname, string pin,string ver)
        {
            // Both arguments are lowercased before quoting; the result is the count of matching
            // rows, converted to int.
            string sWhere = string.Format(@"
 pin={0} and Version={1}
", pin.ToLower().QuotedStr(), ver.ToLower().QuotedStr());
            return SqliteHelper2.DLookup(dbname, "Face", "count(*)", sWhere).AsIntegerF();
        }

        /// <summary>
        /// Inserts one face and returns the result of Exec_S_Access, or 0 after logging when an
        /// exception is thrown.
        /// </summary>
        public static int AddAccess(string dbname, TmpFaceModel face)
        {
            try
            {
                string sSQL = "insert into Face([ID],[PIN],[FID],[Size],[Valid],[TmpStr],[Version],[Reserved]) values (@ID,@PIN,@FID,@Size,@Valid,@TmpStr,@Version,@Reserved) ";

                // Each @name placeholder is replaced as text with a literal; nothing is bound as a
                // real parameter. Integer columns are written unquoted and string columns are
                // written quoted.
                sSQL = sSQL.Replace("@ID", face.ID.IntAsStrF());

                sSQL = sSQL.Replace("@PIN", face.Pin.QuotedStr());

                sSQL = sSQL.Replace("@FID", face.Fid.QuotedStr());

                sSQL = sSQL.Replace("@Size", face.Size.IntAsStrF());

                sSQL = sSQL.Replace("@Valid", face.Valid.QuotedStr());

                sSQL = sSQL.Replace("@TmpStr", face.Tmp.QuotedStr());

                sSQL = sSQL.Replace("@Version", face.Ver.QuotedStr());

                sSQL = sSQL.Replace("@Reserved", face.Reserved.IntAsStrF());

                return SqliteHelper2.Exec_S_Access(dbname, sSQL);
            }
            catch (Exception ex)
            {
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }
            return 0;
        }

        public int Add(string dbname, TmpFaceModel face) 
        {
            // Removes any existing row for the same PIN and FID first, so adding a face twice
            // leaves one row instead of two.
            int res1 = SqliteHelper2.Exec_S_Access(dbname, "delete from [Face] where ( [PIN]= " + CommonClass.T11.AsstringF(face.Pin).QuotedStr() + ") and( FID =" + CommonClass.T11.AsstringF(face.Fid).QuotedStr() + ")");

            // The returned value comes only from the insert.
            return AddAccess(dbname, face);
        }

        /// <summary>
        /// Removes every face whose Pin is in the joined list and returns the value of
        /// Exec_S_Access.
        /// </summary>
        public int Delete(string dbname, List<string> pins) 
        {
            
            string sSql = string.Format(@"
delete from Face  where Pin in ({0});",
 Tools.UnionString(pins));

            return SqliteHelper2.Exec_S_Access(dbname, sSql.ToString());
        }


        /// <summary>
        /// Deletes every row in Face with no condition.
        /// </summary>
        public int ClearAll(string dbname)
        {

            string sSql = "delete from Face ";

            return SqliteHelper2.Exec_S_Access(dbname, sSql.ToString());
        }
    }
}
