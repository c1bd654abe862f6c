using System;
using System.Collections.Generic;
using System.Data;
using Model;

namespace Dal
{
    /// <summary>Commands queued for the devices (table DeviceCmds); a device fetches them on its next poll.</summary>
    public class DeviceCmdDal
    {
        /// <summary>Queues the command under the next free ID; the rows written (1), or 0 on failure.</summary>
        public static int Add(string dbname, DeviceCmdModel cmd)
        {
            cmd.ID = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID(dbname, "DeviceCmds", "ID"));
            return ParamSql.Exec(dbname, "insert into DeviceCmds ([ID],[DevSN],[Content],[CommitTime],[TransTime],[ResponseTime],[ReturnValue]) values (@p0,@p1,@p2,@p3,@p4,@p5,@p6)",
                cmd.ID, cmd.DevSN, cmd.Content, cmd.CommitTime, DateOrNull(cmd.TransTime), DateOrNull(cmd.ResponseTime), cmd.ReturnValue);
        }

        public static List<DeviceCmdModel> Get(string dbname)
        {
            return ParamSql.Rows(dbname, "select * from DeviceCmds order by CommitTime", FromRow);
        }

        /// <summary>The commands committed between start and end, of one device when sn is given.</summary>
        public static List<DeviceCmdModel> GetOplogByTime(string dbname, string start, string end, string sn)
        {
            return ParamSql.ByTime(dbname, "DeviceCmds", "CommitTime", "DevSN", start, end, sn, FromRow);
        }

        /// <summary>Stores when the command went to the device and what it answered; the rows written.</summary>
        public static int Update(string dbname, DeviceCmdModel cmd)
        {
            return ParamSql.Exec(dbname, "update DeviceCmds set [TransTime]=@p0,[ResponseTime]=@p1,[ReturnValue]=@p2 where [ID]=@p3",
                DateOrNull(cmd.TransTime), DateOrNull(cmd.ResponseTime), cmd.ReturnValue, cmd.ID);
        }

        public static int ClearAll(string dbname)
        {
            return SqliteHelper2.Exec_S_Access(dbname, "delete from DeviceCmds");
        }

        /// <summary>A command not yet sent or answered has no time.</summary>
        private static object DateOrNull(DateTime value)
        {
            return value == DateTime.MinValue ? (object)null : value;
        }

        private static DeviceCmdModel FromRow(DataRow row)
        {
            DeviceCmdModel cmd = new DeviceCmdModel();
            cmd.ID = CommonClass.T11.AsIntegerF(row["ID"]);
            cmd.DevSN = CommonClass.T11.AsstringF(row["DevSN"]);
            cmd.Content = CommonClass.T11.AsstringF(row["Content"]);
            cmd.CommitTime = ParamSql.AsDate(row["CommitTime"]);
            cmd.TransTime = ParamSql.AsDate(row["TransTime"]);
            cmd.ResponseTime = ParamSql.AsDate(row["ResponseTime"]);
            cmd.ReturnValue = CommonClass.T11.AsstringF(row["ReturnValue"]);
            return cmd;
        }
    }
}
