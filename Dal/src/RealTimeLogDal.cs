/*
 * Seeds two lookup tables of access event codes and verification modes, reads attendance logs
 * joined to user and device names, and records new punches. Each method takes the database name
 * and hands SQL text to SqliteHelper2, so the class holds no state between calls. Recording a
 * punch writes an AttLog row, appends a push record to a per-device transaction log file, and then
 * writes a second row to another log table, with the punch time split into numeric and string
 * forms. The list overload repeats that single-record path once per model. The two lookup readers
 * return only what the seeding methods have put in their tables.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using Model;

namespace Dal
{
    /// <summary>
    /// Has no fields, so any instance behaves the same and calls do not depend on one another. The
    /// database is chosen on each call by the dbname argument.
    /// </summary>
    public class RealTimeLogDal
    {
        /// <summary>
        /// set access event types
        /// </summary>
        /// <param name="dbname"></param>
        public void setAccType(string dbname)
        {

            // Seeds only when the row count converts to 0, so repeated calls add no duplicates. A
            // table holding any rows is left as it is, even if it has fewer than the full set
            // below. Each row is inserted by its own Exec_S_Access call, and no transaction is
            // opened here. If a call stops partway, later calls see a non-zero count and do not
            // add the missing rows.
            if (CommonClass.T11.AsIntegerF(SqliteHelper2.DLookup(dbname, "AccType", "count(*)")) == 0)
            {
                // Codes are inserted as text literals and are not contiguous: 49 and 50, 63 to 67,
                // 70 to 99 and other ranges get no row. A log whose code falls in a gap finds no
                // matching AccType row.
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('0','Success');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('1','Normal open Verify ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] ,[Event]) Values ('2','First Personnel Open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('3',' Multi Personnel Open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('4',' Super password Open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('5',' Normal Open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('6',' Link event ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('7',' Cancel alarm');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('8',' Remote open door ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('9',' Remote close door');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('10',' Cancel NO ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('11',' Start NO ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('12',' Remote open auxiliary ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('13',' Remote close auxiliary');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('14',' Open with finger ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('15',' Open with multi finger');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('16',' Door keep open fp ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('17',' Card and FP');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('18',' First FP ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('19',' First Card and FP');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('20',' Interval error ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('21',' Sleep door error ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('22',' Illege time');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('23',' Access Denied ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('24',' Antipassback');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('25',' Multi lock lingate ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('26',' Multi card wait  ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('27',' Verified Failed  ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('28',' Door contact overtime');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('29',' Card overtime ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('30',' Password error');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('31',' Fp interval error');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('32',' Multi fp wait ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('33',' Fp overtime ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('34',' Unknown Finger');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('35',' FP Overtime ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('36',' Button overtime');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('37',' Keep open error');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('38',' Loss card ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('39',' Blacklist');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('40',' Multi finger failed ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('41','verify type failed ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('42',' wiegand error');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('43',' reserved 43');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('44',' Remote verify failed');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('45',' Remote verify timeout ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('46',' reserved 46');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('47',' Open door failed');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('48',' Multi personnel failed');");
                // Codes 51 to 62 get a row with an empty Event value. A lookup by one of these
                // codes finds a row, but the row has no description.
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('51','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('52','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('53','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('54','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('55','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('56','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('57','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('58','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('59','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('60','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('61','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('62','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('68',' Temperature error');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('69',' Mask error ');");
                // Codes from 100 to 108 form a separate block after the 68 and 69 entries. Codes
                // 106 to 108 have empty descriptions, like codes 51 to 62.
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('100',' Antistrip alarm ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('101',' Emergency password alarm');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('102',' Unexcept door open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('103',' Emergency fp alarm  ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('104',' Five failed card punch');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('105',' Device offline');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('106','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('107','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('108','');");
                // The 200-range block runs to 255 with gaps at 219, 224, 233 to 236 and 238 to
                // 253. The empty-description entries are at 215 to 218, 229 to 232, 237, 254 and
                // 255.
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('200',' Door open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('201',' Door close');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('202',' Button open door ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('203',' Multi card and fp ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('204',' Keep open end  ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('205',' Remote keep open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('206',' Device Start');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('207',' Password open door ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('208',' Super user open door');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('209',' Door locked ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('210',' Fire event');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('211',' Super user closed ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('212',' Multi card OK ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('213',' First card open');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('214',' Device online ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('215','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('216','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('217','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('218','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('220',' Auxin open');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('221',' Auxin close');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('222',' Remote verify success ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('223',' Remote verify');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('225',' Auxin normal');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('226',' Auxin trigger');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('227',' Double open ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('228',' Double close');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('229','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('230','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('231','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('232','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('237','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('254','');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [AccType]([EventCode] , [Event]) Values ('255','');");
            }

        }
        /// <summary>
        /// set verify type 
        /// </summary>
        /// <param name="dbname"></param>
        public void setVerifyType(string dbname)
        {
            // Uses the same one-time guard as setAccType, keyed on the VerifyType row count. A
            // table that already holds any rows is never changed here.
            if (CommonClass.T11.AsIntegerF(SqliteHelper2.DLookup(dbname, "VerifyType", "count(*)")) == 0)
            {
                // TypeCode values 0 to 25 are contiguous. Each one is a separate Exec_S_Access
                // call, so the same partial-seeding behaviour as the event table applies.
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('0','Vein, face, fingerprint, card, or password (automatically identified) ');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('1','Fingerprint only');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('2','User ID');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('3','Password only');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('4','Card only');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('5','Fingerprint or password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('6','Fingerprint or card');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('7','Card or password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('8','User ID and fingerprint');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('9','Fingerprint and password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('10','Card and fingerprint');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('11','Card and password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('12','Fingerprint, password, and card');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('13','User ID, fingerprint, and password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('14','User ID and fingerprint, or card and fingerprint');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('15','Face');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('16','Face and fingerprint');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('17','Face and password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('18','Face and card');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('19','Face, fingerprint, and card');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('20','Face, fingerprint, and password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('21','Finger vein');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('22','Finger vein and password');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('23','Finger vein and card');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('24','Finger vein, password, and card');");
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('25','Palm');");
                // Code 200 stands apart from the 0 to 25 run. A mode code from 26 to 199, or above
                // 200, has no row in this table.
                SqliteHelper2.Exec_S_Access(dbname,"Insert Into [VerifyType]( [TypeCode],[Type]) Values ('200','Other');");
            }
        }
        /// <summary>
        /// query by time
        /// </summary>
        /// <param name="dbname"></param>
        /// <param name="startTime"></param>
        /// <param name="endTime"></param>
        /// <param name="userid"></param>
        /// <param name="devsn"></param>
        /// <param name="orderbyDevice"></param>
        /// <param name="orderbyuserid"></param>
        /// <returns></returns>
        public DataTable GetByTime(string dbname,DateTime startTime, DateTime endTime, string userid, string devsn,  bool orderbyDevice = false, bool orderbyuserid = false)
        {

            // Builds one SELECT statement as text: a date range first, then an optional user or
            // device filter, then exactly one ORDER BY clause.
            StringBuilder strSql = new StringBuilder();
            // Left joins keep every AttLog row, even with no matching UserInfo PIN or Device
            // DevSN; UserName and DevName are then null. AttLog.DeviceID is matched against
            // Device.DevSN, so AttLog holds the device serial text and not the Device.ID number.
            strSql.Append("select AttLog.*,UserInfo.UserName ,[Device].DevName from \r\n(AttLog left join   UserInfo on (AttLog.[PIN]= UserInfo.[PIN])) \r\nleft join [Device] on (AttLog.[DeviceID]=[Device].[DevSN])   ");

            // On the SQL side, each AttTime becomes the integer Year*10000 + Month*100 + Day, so
            // rows are compared by whole day and the time of day is ignored. Both bounds are
            // inclusive. For example, if startTime and endTime fall on the same calendar day, all
            // of that day's rows match, whatever their clock times. This only works if
            // CommonClass.T11.DateToInt gives the same kind of integer for the bounds.
            strSql.Append(" where ((Year(AttLog.AttTime) * 10000 + Month(AttLog.AttTime) * 100 + Day(AttLog.AttTime))>=" + CommonClass.T11.DateToInt(Convert.ToDateTime(startTime)).ToString() + " )and ((Year(AttLog.AttTime) * 10000 + Month(AttLog.AttTime) * 100 + Day(AttLog.AttTime))<=" + CommonClass.T11.DateToInt(Convert.ToDateTime(endTime)).ToString() + ")");
            // userid must not be null, because Trim is called on it directly; an empty or
            // all-blank string means no user filter. devsn has the same rule on its branch.
            if (userid.Trim() != "")
            {
                // The PIN column is wrapped by SqliteHelper2.GetIntSQLFun, and userid is passed
                // through AsIntegerF. The match is therefore made on those converted forms, not on
                // the raw PIN text.
                strSql.Append(" and " + SqliteHelper2.GetIntSQLFun(dbname, "AttLog.[PIN]") + "=" + CommonClass.T11.AsIntegerF(userid.Trim()).ToString());
            }
            else
            {
                // The device filter is applied only when no user is given. If both userid and
                // devsn are given, only the user filter is used and devsn is ignored.
                if (devsn.Trim() != "")
                {
                    // Compares DeviceID with devsn as passed to QuotedStr, untrimmed. Surrounding
                    // spaces in devsn stay in the compared value, even though only the trimmed
                    // value was tested for blankness.
                    strSql.Append("  and DeviceID=" + CommonClass.T11.QuotedStr(devsn));
                }
                userid = "0";
            }
            // orderbyDevice takes priority: if both flags are true, rows are sorted by device,
            // then by time ascending, and the user ordering is skipped.
            if (orderbyDevice)
                strSql.Append(" order by  DeviceID asc,AttTime asc");
            else if (orderbyuserid)
                strSql.Append(" order by " + SqliteHelper2.GetIntSQLFun(dbname, "AttLog.[PIN]") + " asc,AttTime asc");
            // This condition is the complement of the two branches above, so exactly one ORDER BY
            // is appended. With neither flag set, the newest punches come first.
            if (!orderbyDevice && !orderbyuserid)
                strSql.Append(" order by  AttTime desc");
            // Returns the DataTable from OpenRecordSet unchanged. The columns are all AttLog
            // columns plus UserName and DevName.
            DataTable tab = SqliteHelper2.OpenRecordSet(dbname,strSql.ToString());
            return tab;

        }

        /// <summary>
        /// GetAccType
        /// </summary>
        /// <param name="dbname"></param>
        /// <returns></returns>
        public DataTable GetAccType(string dbname)
        {
            // There is no ORDER BY, so row order is whatever the database returns. The table is
            // empty unless setAccType has seeded it or rows were added elsewhere.
            string strSql  = "select * from AccType";
            DataTable tab = SqliteHelper2.OpenRecordSet(dbname,strSql.ToString());
            return tab;
        }

        /// <summary>
        /// GetVerifyType
        /// </summary>
        /// <param name="dbname"></param>
        /// <returns></returns>
        public DataTable GetVerifyType(string dbname)
        {
            // Returns the VerifyType rows in database order. Callers that need a code-to-text map
            // must build it from TypeCode and Type themselves.
            string strSql = "select * from VerifyType";
            DataTable tab = SqliteHelper2.OpenRecordSet(dbname,strSql.ToString());
            return tab;
        }
        /// <summary>
        /// add single
        /// </summary>
        /// <param name="dbname"></param>
        /// <param name="attlog"></param>
        /// <returns></returns>
       public int Add(string dbname, AttLogModel attlog)
        {
            // Takes the next ID from SqliteHelper2.GetNextID before inserting and writes it into
            // the caller's model. The passed AttLogModel therefore carries the new ID after the
            // call.
            attlog.ID = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID(dbname, "AttLog", "ID"));
            StringBuilder strSql = new StringBuilder();
            strSql.Append("insert into AttLog(");
            // This column list has eleven entries, and the values below are appended in the same
            // order. Adding or moving a column means changing both places together.
            strSql.Append("[PIN] , [AttTime] , [Status] , [Verify] , [WorkCode] , [Reserved1] , [Reserved2] , [DeviceID] , [ID],[Temprature],MaskFlag");
            strSql.Append(") values (");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.PIN));
            strSql.Append(",");
            // AttTime is formatted by SqliteHelper2.SqlAccessSqlDatetime for the given database,
            // while the text fields go through QuotedStr.
            strSql.Append(SqliteHelper2.SqlAccessSqlDatetime(dbname,attlog.AttTime));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.Status));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.Verify));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.WorkCode));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.Reserved1));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.Reserved2));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.DeviceID));
            strSql.Append(",");
            // ID and MaskFlag are appended through AsstringF and IntAsStrF instead of QuotedStr,
            // so they are written without the wrapping used for the text fields.
            strSql.Append(CommonClass.T11.AsstringF(attlog.ID));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.QuotedStr(attlog.Temprature));
            strSql.Append(",");
            strSql.Append(CommonClass.T11.IntAsStrF(attlog.MaskFlag));
            strSql.Append(") ");
            string strSql1 = strSql.ToString();
            // A failure of the AttLog insert is printed to the console along with the statement,
            // and the method goes on. The file record and the second insert below are still
            // attempted.
            try
            {
                SqliteHelper2.Exec_S_Access(dbname,strSql1.ToString());
            }
            catch (Exception ex)
            {
                CommonClass.ConsoleWrite2(strSql1);
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }
            // Builds the record for the per-device transaction log from the same model.
            TPush_record transRec;
            transRec = new TPush_record();
            int deviceRowId, punchDate, punchTime;
            string punchDateStr,punchTimeStr;
            // Looks up the Device row whose DevSN equals the model's DeviceID and takes its ID
            // column. The push record carries that row number, while both SQL inserts store the
            // serial text.
            deviceRowId = CommonClass.T11.AsIntegerF(SqliteHelper2.DLookup(dbname, "Device", "ID", "DevSN=" + CommonClass.T11.QuotedStr(attlog.DeviceID)));
            transRec.DeviceID = deviceRowId.ToString();
            transRec.EnrollNumber = attlog.PIN;
            transRec.Status = attlog.Status;
            transRec.VerifyMode = attlog.Verify;
            transRec.WorkCode = attlog.WorkCode;
            // C# requires ref arguments to be definitely assigned before the call. These zero and
            // empty values are what the second insert stores if DecodeDateTimetostri leaves them
            // unchanged.
            punchDate = 0;
            punchTime = 0;
            punchDateStr = "";
            punchTimeStr = "";
            // A single call both returns the AttTime text for the push record and fills the four
            // ref variables. The second insert uses those variables for its Log_Date, Log_time,
            // Log_Datestr and logt_imestr columns.
            transRec.AttTime = CommonClass.DecodeDateTimetostri(attlog.AttTime, ref punchDate, ref punchTime, ref punchDateStr, ref punchTimeStr);
            // The file name comes from the device serial, not the looked-up row ID. The record is
            // appended before the second insert runs, so it is written even if that insert fails.
            CommonClass.AddToTransLog(CommonClass.GetoutputFileName(attlog.DeviceID), transRec);
            try
            {
                // The column list has sixteen entries, matched one-to-one by the values built on
                // the next line. The order must stay in step when a column is added.
                string SQLstr = "Insert Into   [ZKAttlog]([AttTime] , [DeviceID] , [EnrollNumber] , [LogDate] , [logtime] , [Status] , [VerifyMode] , [WorkCode],[Temprature],Log_Date,Log_time,Log_Datestr,logt_imestr,EnrollNumberi,Tempratured,MaskFlag)";
                // LogDate and logtime come from DateTime.Now, the moment of recording. Log_Date
                // and Log_time come from the decoded punch time, so the two pairs differ when
                // punches are recorded later than they happened. PIN is stored twice, as text and
                // through AsIntegerF in EnrollNumberi. Temperature is also stored twice, as text
                // and through AscurrencyF in Tempratured.
                SQLstr += "Values (" + CommonClass.T11.QuotedStr(CommonClass.DateTimeTostr(attlog.AttTime)) + " , " + CommonClass.T11.QuotedStr(attlog.DeviceID) + " ," + CommonClass.T11.QuotedStr(attlog.PIN) + " , " + CommonClass.T11.DateToInt(DateTime.Now).ToString() + " , " + CommonClass.T11.TimeToInts(DateTime.Now).ToString() + ", " + CommonClass.T11.QuotedStr(attlog.Status) + " , " + CommonClass.T11.QuotedStr(attlog.Verify) + " , " + CommonClass.T11.QuotedStr(attlog.WorkCode)  + "," + CommonClass.T11.QuotedStr(attlog.Temprature) + "," + punchDate.ToString() + "," + punchTime.ToString() + " ," + CommonClass.T11.QuotedStr(punchDateStr) + "," + CommonClass.T11.QuotedStr(punchTimeStr) + "," + CommonClass.T11.AsstringF(CommonClass.T11.AsIntegerF(attlog.PIN)) + "," + CommonClass.T11.AsstringF(CommonClass.T11.AscurrencyF(attlog.Temprature)) + "," + CommonClass.T11.AsstringF(CommonClass.T11.IntAsStrF(attlog.MaskFlag)) + ")";
                // The method's result is what Exec_S_Access returns for this second statement
                // alone. The outcome of the AttLog insert has no effect on it.
                int result = SqliteHelper2.Exec_S_Access(dbname,SQLstr);
                return result;
            }
            catch (Exception ex1)
            {
                // Only the error message is printed here, not the statement. The method then falls
                // through to return 0.
                CommonClass.ConsoleWrite2("error:" + ex1.Message.ToString());
            }
            // Reached only when the second insert throws; the value is then 0.
            return 0;
        }

        /// <summary>
        /// insert many to attlog
        /// </summary>
        /// <param name="dbname"></param>
        /// <param name="modelList"></param>
        /// <returns></returns>
        public int Add(string dbname, List<AttLogModel> modelList)
        {
            List<ManySql> lms = new List<ManySql>();
            StringBuilder strSql;
            string strSql1 = string.Empty;
            // Each model goes through the full single-record path: its own ID lookup, AttLog
            // insert, file append and second insert. The per-record return values are discarded.
            foreach (var model in modelList)
            {
                Add(dbname, model);
            }
            // Returns 1 for any list, including an empty one that writes nothing. Errors caught
            // inside the single-record Add appear only on the console.
            return 1;
        }
        /// <summary>
        /// ClearData
        /// </summary>
        /// <param name="dbname"></param>
        /// <param name="starttime"></param>
        /// <param name="endtime"></param>
        /// <param name="userid"></param>
        /// <param name="devsn"></param>
        /// <returns></returns>
        public int ClearAll(string dbname, DateTime starttime, DateTime endtime, string userid, string devsn)
        {
            // Makes no database call, reads none of its parameters and returns 0 for every input.
            return 0;
        }
    }
}
