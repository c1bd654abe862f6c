/*
 * Reads attendance punches from the AttLog table through ParamSql.Rows, turning each row into an
 * AttLogModel with FromRow. Add hands the punch to RealTimeLogDal. Both filtered reads go through
 * Query, which builds one parameterised statement and fixes its ordering.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Text;
using Model;

namespace Dal
{
    /// <summary>Attendance punches pushed by the devices (table AttLog).</summary>
    public class AttLogDal
    {
        /// <summary>Stores the punch as RealTimeLogDal does (AttLog, the transfer log and ZKAttlog); its result.</summary>
        public static int Add(string dbname, AttLogModel attlog)
        {
            return new RealTimeLogDal().Add(dbname, attlog);
        }

        /// <summary>
        /// No filter: every row, ordered by time only.
        /// </summary>
        public static List<AttLogModel> Get(string dbname)
        {
            return ParamSql.Rows(dbname, "select * from AttLog order by AttTime", FromRow);
        }

        /// <summary>The punches of one user (all when pin is empty) on one device, ordered by device and/or user, then time.</summary>
        public static List<AttLogModel> Get(string dbname, string pin, string devSN, bool orderByDevice, bool orderByUser)
        {
            // A null period adds no time condition, so only the pin and device filters apply.
            return Query(dbname, null, pin, devSN, orderByDevice, orderByUser);
        }

        /// <summary>
        /// The punches between start and end (texts like "2024-3-5 00:00:00"), filtered by user
        /// and device when given, ordered by device and/or user, then time.
        /// </summary>
        public static List<AttLogModel> GetAttlogByTime(string dbname, string start, string end, string pin, string devSN, bool orderByDevice, bool orderByUser)
        {
            // Parsed with the invariant culture, so "2024-3-5 00:00:00" is 5 March; text that
            // cannot be parsed throws before any query runs. Both bounds are inclusive, so an end
            // of "23:59:59" from GetNowDateStr covers the whole day.
            DateTime[] period = { Convert.ToDateTime(start, CultureInfo.InvariantCulture), Convert.ToDateTime(end, CultureInfo.InvariantCulture) };
            return Query(dbname, period, pin, devSN, orderByDevice, orderByUser);
        }

        private static List<AttLogModel> Query(string dbname, DateTime[] period, string pin, string devSN, bool orderByDevice, bool orderByUser)
        {
            // "where 1=1" lets every optional filter start with " and".
            StringBuilder sql = new StringBuilder("select * from AttLog where 1=1");
            List<object> values = new List<object>();
            if (period != null)
            {
                // Each parameter name takes its number from values.Count, the position its value
                // is added at. With a period, pin and device the names are @p0, @p1, @p2 and @p3;
                // without a period, pin gets @p0.
                sql.Append(" and AttTime >= @p" + values.Count + " and AttTime <= @p" + (values.Count + 1));
                values.AddRange(new object[] { period[0], period[1] });
            }
            // A null or empty pin means no user filter.
            if (!string.IsNullOrEmpty(pin))
            {
                sql.Append(" and PIN = @p" + values.Count);
                values.Add(pin);
            }
            if (!string.IsNullOrEmpty(devSN))
            {
                // The device serial is matched against the DeviceID column.
                sql.Append(" and DeviceID = @p" + values.Count);
                values.Add(devSN);
            }
            sql.Append(" order by ");
            // Each chosen key ends in a comma and AttTime always closes the list. With both flags
            // set the result is "order by DeviceID,PIN,AttTime"; with neither it is "order by
            // AttTime".
            if (orderByDevice)
                sql.Append("DeviceID,");
            if (orderByUser)
                sql.Append("PIN,");
            sql.Append("AttTime");
            return ParamSql.Rows(dbname, sql.ToString(), FromRow, values.ToArray());
        }

        /// <summary>
        /// Nulls become 0 or "" through the T11 conversions. DeviceName, UserName, statusstr and
        /// VerifyModeStr are not read from the row and stay null.
        /// </summary>
        private static AttLogModel FromRow(DataRow row)
        {
            AttLogModel attlog = new AttLogModel();
            attlog.ID = CommonClass.T11.AsIntegerF(row["ID"]);
            attlog.PIN = CommonClass.T11.AsstringF(row["PIN"]);
            attlog.AttTime = ParamSql.AsDate(row["AttTime"]);
            attlog.Status = CommonClass.T11.AsstringF(row["Status"]);
            attlog.Verify = CommonClass.T11.AsstringF(row["Verify"]);
            attlog.WorkCode = CommonClass.T11.AsstringF(row["WorkCode"]);
            attlog.Reserved1 = CommonClass.T11.AsstringF(row["Reserved1"]);
            attlog.Reserved2 = CommonClass.T11.AsstringF(row["Reserved2"]);
            attlog.DeviceID = CommonClass.T11.AsstringF(row["DeviceID"]);
            attlog.Temprature = CommonClass.T11.AsstringF(row["Temprature"]);
            attlog.MaskFlag = CommonClass.T11.AsIntegerF(row["MaskFlag"]);
            return attlog;
        }
    }
}
