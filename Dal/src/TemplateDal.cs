/*
 * Gives the FPVer9 and Face tables the same data access, because both hold the same template
 * columns. Each Dal class passes its table name to TemplateTable, which reads every row into a
 * model and inserts through ParamSql. Add replaces any template with the same PIN and FID, while
 * AddAccess only inserts.
 */
using System.Collections.Generic;
using Model;

namespace Dal
{
    /// <summary>Fingerprint (algorithm 9) templates, table FPVer9.</summary>
    public class FPVer9Dal
    {
        public static List<FPVer9Model> Get(string dbname) { return TemplateTable.Get<FPVer9Model>(dbname, "FPVer9"); }
        public static int Add(string dbname, FPVer9Model fp) { return TemplateTable.Add(dbname, "FPVer9", fp); }
        public static int AddAccess(string dbname, FPVer9Model fp) { return TemplateTable.AddAccess(dbname, "FPVer9", fp); }
    }

    /// <summary>Face templates, table Face.</summary>
    public class FaceDal
    {
        public static List<FaceModel> Get(string dbname) { return TemplateTable.Get<FaceModel>(dbname, "Face"); }
        public static int Add(string dbname, FaceModel face) { return TemplateTable.Add(dbname, "Face", face); }
        public static int AddAccess(string dbname, FaceModel face) { return TemplateTable.AddAccess(dbname, "Face", face); }
    }

    /// <summary>The template tables (ID, PIN, FID, Size, Valid, TmpStr, Version, Reserved) as FPVer10Dal reads and writes them.</summary>
    internal static class TemplateTable
    {
        /// <summary>
        /// T must derive from FPVer9Model, which lets FaceModel rows fill the same properties. The
        /// query has no ORDER BY, so the rows come back in whatever order the database returns
        /// them.
        /// </summary>
        public static List<T> Get<T>(string dbname, string table) where T : FPVer9Model, new()
        {
            return ParamSql.Rows(dbname, "select * from " + table, re => new T
            {
                ID = CommonClass.T11.AsIntegerF(re["ID"]),
                PIN = CommonClass.T11.AsstringF(re["PIN"]),
                FID = CommonClass.T11.AsstringF(re["FID"]),
                Size = CommonClass.T11.AsIntegerF(re["Size"]),
                Valid = CommonClass.T11.AsstringF(re["Valid"]),
                TmpStr = CommonClass.T11.AsstringF(re["TmpStr"]),
                Version = CommonClass.T11.AsstringF(re["Version"]),
                Reserved = CommonClass.T11.AsIntegerF(re["Reserved"])
            });
        }

        /// <summary>Replaces the user's template of that finger: the old one is deleted first.</summary>
        public static int Add(string dbname, string table, FPVer9Model fp)
        {
            // The delete's row count is ignored, so the result is the insert's alone: 1, or 0 if
            // the insert fails, even when the delete has already removed the old template.
            ParamSql.Exec(dbname, "delete from [" + table + "] where [PIN] = @p0 and FID = @p1", fp.PIN, fp.FID);
            return AddAccess(dbname, table, fp);
        }

        public static int AddAccess(string dbname, string table, FPVer9Model fp)
        {
            // Inserts the row as given, its ID included; unlike OpLogDal.Add, no ID is generated
            // here.
            return ParamSql.Exec(dbname, "insert into " + table + "([ID],[PIN],[FID],[Size],[Valid],[TmpStr],[Version],[Reserved]) values (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7)",
                fp.ID, fp.PIN, fp.FID, fp.Size, fp.Valid, fp.TmpStr, fp.Version, fp.Reserved);
        }
    }
}
