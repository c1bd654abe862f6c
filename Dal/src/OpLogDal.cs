/*
 * Maps the OpLog table to OpLogModel objects. Add fills in the ID and inserts through
 * ParamSql.Exec, while Get and GetOplogByTime read through ParamSql.Rows or ParamSql.ByTime and
 * turn each row into a model with FromRow. The values travel as bound parameters, not as text
 * pasted into the SQL.
 */
using System.Collections.Generic;
using System.Data;
using Model;

namespace Dal
{
    /// <summary>Operation logs pushed by the devices (table OpLog).</summary>
    public class OpLogDal
    {
        /// <summary>Stores the log under the next free ID; the rows written (1), or 0 on failure.</summary>
        public static int Add(string dbname, OpLogModel oplog)
        {
            // The ID is written into the caller's model before the insert runs, so the model keeps
            // it even when the insert fails and 0 is returned.
            oplog.ID = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID(dbname, "OpLog", "ID"));
            return ParamSql.Exec(dbname, "insert into OpLog ([ID],[Operator],[OpTime],[OpType],[User],[Obj1],[Obj2],[Obj3],[Obj4],[DeviceID]) values (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9)",
                oplog.ID, oplog.Operator, oplog.OpTime, oplog.OpType, oplog.User, oplog.Obj1, oplog.Obj2, oplog.Obj3, oplog.Obj4, oplog.DeviceID);
        }

        public static List<OpLogModel> Get(string dbname)
        {
            return ParamSql.Rows(dbname, "select * from OpLog order by OpTime", FromRow);
        }

        /// <summary>The logs between start and end, of one device when sn is given.</summary>
        public static List<OpLogModel> GetOplogByTime(string dbname, string start, string end, string sn)
        {
            // DeviceID is the filter column here, so sn is matched against the device ID each log
            // was stored under.
            return ParamSql.ByTime(dbname, "OpLog", "OpTime", "DeviceID", start, end, sn, FromRow);
        }

        private static OpLogModel FromRow(DataRow row)
        {
            OpLogModel oplog = new OpLogModel();
            oplog.ID = CommonClass.T11.AsIntegerF(row["ID"]);
            oplog.Operator = CommonClass.T11.AsstringF(row["Operator"]);
            // An empty OpTime becomes DateTime.MinValue through AsDate instead of throwing.
            oplog.OpTime = ParamSql.AsDate(row["OpTime"]);
            oplog.OpType = CommonClass.T11.AsstringF(row["OpType"]);
            oplog.User = CommonClass.T11.AsstringF(row["User"]);
            oplog.Obj1 = CommonClass.T11.AsstringF(row["Obj1"]);
            oplog.Obj2 = CommonClass.T11.AsstringF(row["Obj2"]);
            oplog.Obj3 = CommonClass.T11.AsstringF(row["Obj3"]);
            oplog.Obj4 = CommonClass.T11.AsstringF(row["Obj4"]);
            oplog.DeviceID = CommonClass.T11.AsstringF(row["DeviceID"]);
            return oplog;
        }
    }
}
