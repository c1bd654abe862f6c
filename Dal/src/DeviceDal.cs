/*
 * Maps rows of the Device table in the database named by dbname to DeviceModel objects, and writes
 * them back by building SQL text that SqliteHelper2 runs. Reads go through GetAll or OpenRecordSet
 * and then FillDeviceFromDataRow, which copies each column into a model. Inserts go through
 * AddAccess. AddAccess first asks checkvalidBeforeAdd whether the device-count and serial limits
 * held in CommonClass.serverRec allow one more row. Update is a delete by ID followed by the same
 * AddAccess insert. The remaining methods each build an UPDATE or DELETE keyed by DevSN; several
 * return early or hand back null or an empty list when dbname is empty.
 */
using System;
using System.Linq;
using System.Text;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using Model;
using Utils;

namespace Dal
{
    /// <summary>
    /// 考勤机基础参数表设备信息表
    /// </summary>
    public class DeviceDal
    {
        /// <summary>
        /// Copies each named column of a Device row into the given model, converting through
        /// AsIntegerF or AsstringF. The row must carry every one of these column names, since
        /// indexing a DataRow by a missing column throws. The ref model is only written to, so
        /// callers pass one they have just created.
        /// </summary>
        public static void FillDeviceFromDataRow(DataRow sdr, ref DeviceModel device)
        {
            device.ID = CommonClass.T11.AsIntegerF(sdr["ID"]);
            device.DevSN = CommonClass.T11.AsstringF(sdr["DevSN"]);
            device.TransInterval = CommonClass.T11.AsIntegerF(sdr["TransInterval"]);
            device.TransTimes = CommonClass.T11.AsstringF(sdr["TransTimes"]);
            device.Encrypt = CommonClass.T11.AsstringF(sdr["Encrypt"]);
            // If Convert.ToDateTime cannot parse the LastRequestTime text, the exception is
            // swallowed. The model keeps its earlier LastRequestTime, and the remaining columns
            // still load.
            try
            {
                device.LastRequestTime = Convert.ToDateTime(CommonClass.T11.AsstringF(sdr["LastRequestTime"]));
            }
            catch { }
            device.DevIP = CommonClass.T11.AsstringF(sdr["DevIP"]);
            device.DevMac = CommonClass.T11.AsstringF(sdr["DevMac"]);
            device.DevFPVersion = CommonClass.T11.AsstringF(sdr["DevFPVersion"]);
            device.DevFirmwareVersion = CommonClass.T11.AsstringF(sdr["DevFirmwareVersion"]);
            device.UserCount = CommonClass.T11.AsIntegerF(sdr["UserCount"]);
            device.AttCount = CommonClass.T11.AsIntegerF(sdr["AttCount"]);
            device.DevName = CommonClass.T11.AsstringF(sdr["DevName"]);
            device.FpCount = CommonClass.T11.AsIntegerF(sdr["FpCount"]);
            device.TimeZone = CommonClass.T11.AsstringF(sdr["TimeZone"]);
            device.Timeout = CommonClass.T11.AsIntegerF(sdr["Timeout"]);
            device.SyncTime = CommonClass.T11.AsIntegerF(sdr["SyncTime"]);
            device.ATTLOGStamp = CommonClass.T11.AsstringF(sdr["ATTLOGStamp"]);
            device.OPERLOGStamp = CommonClass.T11.AsstringF(sdr["OPERLOGStamp"]);
            device.ATTPHOTOStamp = CommonClass.T11.AsstringF(sdr["ATTPHOTOStamp"]);
            device.ErrorDelay = CommonClass.T11.AsstringF(sdr["ErrorDelay"]);
            device.Delay = CommonClass.T11.AsstringF(sdr["Delay"]);
            device.TransFlag = CommonClass.T11.AsstringF(sdr["TransFlag"]);
            device.Realtime = CommonClass.T11.AsstringF(sdr["Realtime"]);
            device.VendorName = CommonClass.T11.AsstringF(sdr["VendorName"]);
            device.MaxPackageSize = CommonClass.T11.AsstringF(sdr["MaxPackageSize"]);
            device.PushVersion = CommonClass.T11.AsstringF(sdr["PushVersion"]);
            device.SessionID = CommonClass.T11.AsstringF(sdr["SessionID"]);
            device.DeviceType = CommonClass.T11.AsstringF(sdr["DeviceType"]);
            device.AccSupportFunList = CommonClass.T11.AsstringF(sdr["AccSupportFunList"]);
            device.MachineType = CommonClass.T11.AsstringF(sdr["MachineType"]);
            device.RegistryCode = CommonClass.T11.AsstringF(sdr["RegistryCode"]);
            device.RegistryCode = CommonClass.T11.AsstringF(sdr["RegistryCode"]);
            device.Stamp = CommonClass.T11.AsstringF(sdr["Stamp"]);
            device.FirmVer = CommonClass.T11.AsstringF(sdr["FirmVer"]);
            device.AccCount = CommonClass.T11.AsIntegerF(sdr["AccCount"]);
            device.DateFmtFunOn = CommonClass.T11.AsIntegerF(sdr["DateFmtFunOn"]);
            device.IRTempDetectionFunOn = CommonClass.T11.AsstringF(sdr["IRTempDetectionFunOn"]);
            device.MaskDetectionFunOn = CommonClass.T11.AsstringF(sdr["MaskDetectionFunOn"]);
            device.UserPicURLFunOn = CommonClass.T11.AsstringF(sdr["UserPicURLFunOn"]);
            device.MultiBioDataSupport = CommonClass.T11.AsstringF(sdr["MultiBioDataSupport"]);
            device.MultiBioPhotoSupport = CommonClass.T11.AsstringF(sdr["MultiBioPhotoSupport"]);
            device.MultiBioVersion = CommonClass.T11.AsstringF(sdr["MultiBioVersion"]);
            device.MultiBioCount = CommonClass.T11.AsstringF(sdr["MultiBioCount"]);
            device.MaxMultiBioDataCount = CommonClass.T11.AsstringF(sdr["MaxMultiBioDataCount"]);
            device.MaxMultiBioPhotoCount = CommonClass.T11.AsstringF(sdr["MaxMultiBioPhotoCount"]);
            device.ATTLOGStamp = CommonClass.T11.AsstringF(sdr["ATTLOGStamp"]);
            device.OPERLOGStamp = CommonClass.T11.AsstringF(sdr["OPERLOGStamp"]);
            device.ATTPHOTOStamp = CommonClass.T11.AsstringF(sdr["ATTPHOTOStamp"]);
            device.TransFlag = CommonClass.T11.AsstringF(sdr["TransFlag"]);
            device.DevFirmwareVersion = CommonClass.T11.AsstringF(sdr["DevFirmwareVersion"]);
            device.ATTPHOTOStamp = CommonClass.T11.AsstringF(sdr["ATTPHOTOStamp"]);
            device.ATTPHOTOStamp = CommonClass.T11.AsstringF(sdr["ATTPHOTOStamp"]);
            // AddAccess sets TerminalID to the row's ID when it is zero, so rows inserted there
            // carry it unless the ID itself was zero.
            device.TerminalID = CommonClass.T11.AsIntegerF(sdr["TerminalID"]);

        }
        /// <summary>
        /// 根据查询条件返回datatable
        /// </summary>
        /// <returns></returns>
        public static DataTable GetAll(string dbname, string sqlWhere)
        {
            // An empty or null condition gives the unfiltered query. Otherwise the caller's text
            // is appended verbatim after "where", so it must already be valid SQL: "DevSN='123'"
            // gives "select * from Device where DevSN='123';".
            sqlWhere = string.IsNullOrEmpty(sqlWhere) ? "" : "where " + sqlWhere;
            var sqlstr = string.Format("select * from Device {0};", sqlWhere);
            // An empty dbname returns null rather than a table. Get and checkvalidBeforeAdd both
            // test for null; a null dbname is not caught by this test.
            if (dbname == "")
                return null;
            return SqliteHelper2.OpenRecordSet(dbname, sqlstr);
        }
        /// <summary>
        /// 根据设备SN号返回设备信息
        /// </summary>
        /// <param name="devSN"></param>
        /// <returns></returns>
        public static DeviceModel Get(string dbname, string devSN)
        {
            if (dbname == "")
                return null;
            // Filters on DevSN using the serial as returned by QuotedStr. If several rows share
            // that serial, only the first one returned is used.
            DataTable dt = GetAll(dbname, string.Format("DevSN={0}", CommonClass.T11.QuotedStr(devSN)));
            // No match and a failed query both give null rather than an empty model.
            if (dt == null || dt.Rows.Count == 0)
                return null;
            var device = new DeviceModel();
            FillDeviceFromDataRow(dt.Rows[0], ref device);
            return device;
        }

        /// <summary>
        /// 获取所有的设备信息
        /// </summary>
        /// <returns></returns>
        public static List<DeviceModel> GetAllList(string dbname)
        {
            // Callers get a list, not null: it is empty when dbname is empty or when the query
            // returns null.
            List<DeviceModel> list = new List<DeviceModel>();
            if (dbname == "")
                return list;
            // Reads every row with no condition, unlike GetAll, which can take one.
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, "Select * From Device ");
            if (dt != null)
            {
                foreach (DataRow SDr in dt.Rows)
                {
                    var device = new DeviceModel();
                    FillDeviceFromDataRow(SDr, ref device);
                    list.Add(device);
                    // Application.DoEvents lets the Windows Forms message loop run after each row,
                    // so the UI keeps responding while many devices load. It also means other UI
                    // event handlers may run partway through this loop.
                    Application.DoEvents();

                }
            }
            return list;
        }

        /// <summary>
        ///  return 0 if error
        /// </summary>
        /// <param name="device"></param>
        /// <returns></returns>
        public static int Add(string dbname, DeviceModel device)
        {

            // Returns whatever AddAccess returns: 0 when validation fails, when the serial is "0"
            // or when an exception is caught.
            return AddAccess(dbname, device);

        }


        /// <summary>
        /// Returns false when one more device would pass a limit in CommonClass.serverRec. It
        /// counts the existing rows and adds one: with 5 rows and a limit of 5, 6 &gt; 5 gives
        /// false. A null table from GetAll skips that count test.
        /// </summary>
        public static bool checkvalidBeforeAdd(string dbname, DeviceModel device)
        {
            if (CommonClass.serverRec.ISClockLimited)
            {
                var dt = GetAll(dbname, "");
                if (dt != null)
                {
                    // An empty Device table returns true at once. That skips the later
                    // serial-limit branch, so the first device is accepted even when its serial is
                    // not listed.
                    if (dt.Rows.Count == 0) return true;
                    var newCount = dt.Rows.Count + 1;
                    if (newCount > CommonClass.serverRec.ClockLimitedClockNo)
                    {
                        return false;
                    }

                }
            }

            // Under the serial limit, the same count test is repeated against
            // SerialLimitedClockNo. After that, the device's serial must appear in an active
            // ZKDeviceSerials row.
            if (CommonClass.serverRec.ISSerialLimited)
            {
                var dt = GetAll(dbname, "");
                if (dt != null)
                {
                    if (dt.Rows.Count == 0) return true;
                    var newCount = dt.Rows.Count + 1;
                    if (newCount > CommonClass.serverRec.SerialLimitedClockNo)
                    {
                        return false;
                    }

                }

                // Only rows whose active value is not 0 count, and DevSN must equal DeviceSerial
                // as plain string equality. If this query returns null, the device is accepted.
                var dt2 = SqliteHelper2.OpenRecordSet(dbname, "select * from ZKDeviceSerials where  active<>0");
                if (dt2 != null)
                {
                    bool find = false;
                    foreach (DataRow sdr in dt2.Rows)
                    {
                        if (device.DevSN == CommonClass.T11.AsstringF(sdr["DeviceSerial"]))
                        {
                            find = true;
                            return true;
                        }
                    }

                    // Reached only when no active row matched, because a match returns from inside
                    // the loop.
                    if (!find)
                    {
                        return false;
                    }


                }
            }
            return true;
        }


        /// <summary>
        /// 添加一台设备
        /// </summary>
        /// <param name="device"></param>
        /// <returns></returns>
        public static int AddAccess(string dbname, DeviceModel device)
        {
            // Validation runs first, so a rejected device returns 0 before any ID is assigned or
            // any SQL is sent.
            if (!checkvalidBeforeAdd(dbname, device))
                return 0;


            int iRes = 0;


            // A serial that converts to "0" is refused with 0.
            if (CommonClass.T11.AsstringF(device.DevSN) == "0")
            {
                return 0;
            }


            // When TransFlag is "0" or empty, it gets a tab-separated default list of data kinds.
            // The change is made on the caller's model object, so the caller sees it after the
            // insert.
            if ((device.TransFlag == "0") || (device.TransFlag == ""))
                device.TransFlag = "TransData AttLog\tOpLog\tAttPhoto\tEnrollUser\tChgUser\tEnrollFP\tChgFP\tFACE";

            string strSql = "";
            try
            {
                // The two lists are parallel: the column name at each index pairs with the value
                // at the same index in FieldConList. Any column added or removed must change both
                // lists at the same position.
                List<string> FieldNameList = new List<string>();
                List<string> FieldConList = new List<string>();
                FieldNameList.Add("ID");
                FieldNameList.Add("DevSN");
                FieldNameList.Add("DevName");
                FieldNameList.Add("ATTLOGStamp");
                FieldNameList.Add("OPERLOGStamp");
                FieldNameList.Add("ATTPHOTOStamp");
                FieldNameList.Add("ErrorDelay");
                FieldNameList.Add("Delay");
                FieldNameList.Add("TransFlag");
                FieldNameList.Add("Realtime");
                FieldNameList.Add("TransInterval");
                FieldNameList.Add("TransTimes");
                FieldNameList.Add("Encrypt");
                FieldNameList.Add("LastRequestTime");
                FieldNameList.Add("DevIP");
                FieldNameList.Add("DevMac");
                FieldNameList.Add("DevFPVersion");
                FieldNameList.Add("DevFirmwareVersion");
                FieldNameList.Add("UserCount");
                FieldNameList.Add("AttCount");
                FieldNameList.Add("FpCount");
                FieldNameList.Add("TimeZone");
                FieldNameList.Add("Timeout");
                FieldNameList.Add("SyncTime");
                FieldNameList.Add("VendorName");
                FieldNameList.Add("MaxPackageSize");
                FieldNameList.Add("PushVersion");
                FieldNameList.Add("SessionID");
                FieldNameList.Add("DeviceType");
                FieldNameList.Add("AccSupportFunList");
                FieldNameList.Add("MachineType");
                FieldNameList.Add("RegistryCode");
                FieldNameList.Add("Stamp");
                FieldNameList.Add("FirmVer");
                FieldNameList.Add("AccCount");
                FieldNameList.Add("DateFmtFunOn");
                FieldNameList.Add("IRTempDetectionFunOn");
                FieldNameList.Add("MaskDetectionFunOn");
                FieldNameList.Add("UserPicURLFunOn");
                FieldNameList.Add("MultiBioDataSupport");
                FieldNameList.Add("MultiBioPhotoSupport");
                FieldNameList.Add("MultiBioVersion");
                FieldNameList.Add("MultiBioCount");
                FieldNameList.Add("MaxMultiBioDataCount");
                FieldNameList.Add("MaxMultiBioPhotoCount");
                FieldNameList.Add("TransTables");
                FieldNameList.Add("TerminalID");

                // A zero ID takes the next value from GetNextID for the Device table's Id column.
                // A zero TerminalID then copies that ID. Both values are written back into the
                // caller's model.
                if (device.ID == 0)
                    device.ID = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID(dbname, "Device", "Id", ""));
                if (device.TerminalID == 0)
                    device.TerminalID = device.ID;


                // Integer columns go through IntAsStrF and text columns through QuotedStr, in the
                // same order as the names above.
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.ID));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.DevSN));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.DevName));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.ATTLOGStamp));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.OPERLOGStamp));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.ATTPHOTOStamp));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.ErrorDelay));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.Delay));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.TransFlag));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.Realtime));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.TransInterval));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.TransTimes));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.Encrypt));
                // LastRequestTime is formatted by SqlAccessSqlDatetime for the database named by
                // dbname, not quoted like the text columns.
                FieldConList.Add(SqliteHelper2.SqlAccessSqlDatetime(dbname, device.LastRequestTime));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.DevIP));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.DevMac));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.DevFPVersion));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.DevFirmwareVersion));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.UserCount));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.AttCount));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.FpCount));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.TimeZone));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.Timeout));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.SyncTime));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.VendorName));
                // MaxPackageSize is a string in the model but is converted with AsIntegerF and
                // written as a number.
                FieldConList.Add(CommonClass.T11.IntAsStrF(CommonClass.T11.AsIntegerF(device.MaxPackageSize)));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.PushVersion));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.SessionID));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.DeviceType));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.AccSupportFunList));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MachineType));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.RegistryCode));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.Stamp));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.FirmVer));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.AccCount));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.DateFmtFunOn));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.IRTempDetectionFunOn));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MaskDetectionFunOn));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.UserPicURLFunOn));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MultiBioDataSupport));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MultiBioPhotoSupport));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MultiBioVersion));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MultiBioCount));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MaxMultiBioDataCount));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.MaxMultiBioPhotoCount));
                FieldConList.Add(CommonClass.T11.QuotedStr(device.TransTables));
                FieldConList.Add(CommonClass.T11.IntAsStrF(device.TerminalID));



                // FillSQLStatement joins the name and value lists into the rest of the insert
                // statement; the false flag is passed through as is.
                strSql = "insert into Device " + CommonClass.FillSQLStatement(FieldNameList, FieldConList, false);
                iRes = SqliteHelper2.Exec_S_Access(dbname, strSql);
                // The statement is logged as a success whenever Exec_S_Access returns without
                // throwing, whatever count it reports.
                CommonClass.ConsoleWrite2("Success:" + strSql.ToString());

                // Sets devid equal to id on every row whose devid is 0, not only the new row. Its
                // result replaces the insert's count in iRes, so the method returns the count from
                // this update.
                iRes = SqliteHelper2.Exec_S_Access(dbname, "Update [Device] set Devid = [id] where devid=0 ");

            }
            catch (Exception ex)
            {

                // Any exception is logged with the statement and its message and then swallowed.
                // iRes then holds whatever was set before the throw, which is 0 if the insert
                // itself threw.
                CommonClass.ConsoleWrite2("error:" + strSql.ToString());
                CommonClass.ConsoleWrite2("error:" + ex.Message.ToString());
            }
            return iRes;
        }
        /// <summary>
        /// 删除设备
        /// </summary>
        /// <param name="pins"></param>
        /// <returns></returns>
        public static int Delete(string dbname, List<string> pins)
        {
            StringBuilder strSql = new StringBuilder();
            strSql.Append("delete from Device ");
            // Deletes every row whose DevSN appears in the IN list text that Tools.UnionString
            // builds from pins.
            strSql.Append(string.Format("  where DevSN in ({0}) ", Tools.UnionString(pins)));
            return SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }
        /// <summary>
        /// 删除设备
        /// </summary>
        /// <param name="pins"></param>
        /// <returns></returns>
        public static int Delete(string dbname, string pins)
        {
            StringBuilder strSql = new StringBuilder();
            strSql.Append("delete from Device ");
            // This overload treats the whole string as one quoted value, so only serials exactly
            // equal to pins are deleted. A comma-separated string is not split into several
            // serials.
            strSql.Append(string.Format("  where DevSN in ({0}) ", CommonClass.T11.QuotedStr(pins)));
            return SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }

        /// <summary>
        /// 修改一台设备更新所有
        /// </summary>
        /// <param name="device"></param>
        /// <returns></returns>
        public static int Update(string dbname, DeviceModel device)
        {
            if (dbname == "")
                return 0;

            // Update deletes the row with this ID and lets AddAccess insert the model again under
            // the same ID. The delete is not undone if AddAccess then returns 0. Because the old
            // row is gone before the limit check runs, 5 rows with a limit of 5 become 4, and 4 +
            // 1 = 5 passes.
            SqliteHelper2.Exec_S_Access(dbname, "delete from Device  where [ID]=" + device.ID.ToString());
            return AddAccess(dbname, device);

        }
        /// <summary>
        /// 更新sessionid
        /// </summary>
        /// <param name="sessinoID"></param>
        /// <param name="devSN"></param>
        /// <returns></returns>
        public int UpdateSession(string dbname, string sessinoID, string devSN)
        {
            // An instance method, unlike most here, so it needs a DeviceDal object. It sets
            // SessionID on every row with this DevSN, and the statement is built by concatenation,
            // not by format placeholders.
            var strSql = string.Format("update Device set   SessionID = " + CommonClass.T11.QuotedStr(sessinoID) + "  where DevSN=" + CommonClass.T11.QuotedStr(devSN));

            return SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }
        /// <summary>
        /// 修改考勤记录戳记
        /// </summary>
        /// <param name="stamp"></param>
        /// <param name="devSN"></param>
        public static void UpdateATTLOGStamp(string dbname, string stamp, string devSN)
        {
            // A null dbname becomes empty, but an empty dbname does not return early here, unlike
            // UpdateOPERLOGStamp; it is passed straight on to Exec_S_Access.
            if (dbname == null)
                dbname = "";

            StringBuilder strSql = new StringBuilder();
            strSql.Append("update Device set ");
            strSql.Append(" ATTLOGStamp =  " + CommonClass.T11.QuotedStr(stamp));
            strSql.Append(" where DevSN= " + CommonClass.T11.QuotedStr(devSN));
            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }
        /// <summary>
        /// 考勤记录戳记清零
        /// </summary>
        /// <param name="snList"></param>
        public static void SetZeroATTLOGStamp(string dbname, List<string> snList)
        {
            StringBuilder strSql = new StringBuilder();
            strSql.Append("update Device set ");
            strSql.Append(" ATTLOGStamp = '0' ");
            strSql.Append(" where DevSN= ");

            string sql = strSql.ToString();
            string strsql = "";
            // Builds one UPDATE per serial and joins them with semicolons into a single batch: two
            // serials give two statements sent in one call. An empty list sends an empty string,
            // and any error from the batch is swallowed.
            for (int i = 0, len = snList.Count; i < len; i++)
            {
                string one = sql + CommonClass.T11.QuotedStr(snList[i]);
                strsql = strsql + one + ";";

            }
            try
            {
                SqliteHelper2.Exec_S_Access(dbname, strsql);
            }
            catch { }
        }
        /// <summary>
        /// 修改操作记录戳记
        /// </summary>
        /// <param name="stamp"></param>
        /// <param name="devSN"></param>
        public static void UpdateOPERLOGStamp(string dbname, string stamp, string devSN)
        {
            // An empty dbname returns without running anything.
            if (dbname == "")
                return;

            StringBuilder strSql = new StringBuilder();
            strSql.Append("update Device set ");
            strSql.Append(" OPERLOGStamp =  " + CommonClass.T11.QuotedStr(stamp));
            strSql.Append(" where DevSN= " + CommonClass.T11.QuotedStr(devSN));
            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }

        /// <summary>
        /// 删除没有sn号的设备
        /// </summary>
        public static void DeleteZeroOrEmptySerial(string dbname)
        {
            try
            {
                // Three deletes, each in its own try, so a failure in one does not stop the next.
                // This first one uses the IsNull(...) function form.
                SqliteHelper2.Exec_S_Access(dbname, "Delete from Device where (ID=0) or (IsNull(DevSN)) or (DevSN='')");
            }
            catch { }
            try
            {
                // Uses the IS NULL operator form, so rows without a serial are removed by
                // whichever of the two forms the database accepts.
                SqliteHelper2.Exec_S_Access(dbname, "Delete from Device where (ID=0) or (DevSN Is Null)or (DevSN='')");
            }
            catch { }
            try
            {
                // Removes rows with ID 0 even if both earlier statements failed.
                SqliteHelper2.Exec_S_Access(dbname, "Delete from Device where ID=0");
            }
            catch { }
        }


        /// <summary>
        ///  修改照片戳记
        /// </summary>
        /// <param name="stamp"></param>
        /// <param name="devSN"></param>
        public static void UpdateATTPHOTOStamp(string dbname, string stamp, string devSN)
        {
            if (dbname == "")
                return;

            StringBuilder strSql = new StringBuilder();
            strSql.Append("update Device set ");
            strSql.Append(" ATTPHOTOStamp = " + CommonClass.T11.QuotedStr(stamp));
            strSql.Append(" where DevSN=" + CommonClass.T11.QuotedStr(devSN));
            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }

        public static void SetZeroStamp(string dbname, List<string> snList)
        {

            StringBuilder strSql = new StringBuilder();
            strSql.Append("update Device set ");
            // Resets all three stamps in one statement per serial, batched and error-swallowed the
            // same way as SetZeroATTLOGStamp.
            strSql.Append(" OPERLOGStamp = '0', ");
            strSql.Append(" ATTLOGStamp = '0', ");
            strSql.Append(" ATTPHOTOStamp = '0' ");

            strSql.Append(" where DevSN=");
            string sql = strSql.ToString();
            string strsql = "";
            for (int i = 0, len = snList.Count; i < len; i++)
            {
                string one = sql + CommonClass.T11.QuotedStr(snList[i]);
                strsql = strsql + one + ";";

            }

            try
            {
                SqliteHelper2.Exec_S_Access(dbname, strsql.ToString());
            }
            catch { }


        }

        public static void SetLastRequestTime(string dbname, string DevSN)
        {

            StringBuilder strSql = new StringBuilder();
            strSql.Append("update Device set ");
            // The time comes from the local clock via DateTime.Now and is formatted for the
            // database named by dbname.
            strSql.Append(" LastRequestTime =" + SqliteHelper2.SqlAccessSqlDatetime(dbname, System.DateTime.Now));
            strSql.Append(" where DevSN=" + CommonClass.T11.QuotedStr(DevSN));

            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }


        public static void UpdateVendorName(string dbname, string sn, string vendorName)
        {

            StringBuilder strSql = new StringBuilder();
            strSql.Append("update Device set ");
            // Sets VendorName on every row with this serial; there is no empty-dbname check.
            strSql.Append(" VendorName =" + CommonClass.T11.QuotedStr(vendorName));
            strSql.Append(" where DevSN=" + CommonClass.T11.QuotedStr(sn));

            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());

        }
        /// <summary>
        /// An instance variant that sends one UPDATE with an IN list instead of a batch. sn gathers
        /// each serial's QuotedStr output separated by commas, so two serials give "in (x,y)"; an
        /// empty list gives "in ()".
        /// </summary>
        public void SetZeroAttLogStamp(string dbname, List<string> listDevSn)
        {
            string sn = "";
            for (int i = 0; i < listDevSn.Count; i++)
            {
                if (sn == "")
                    sn = CommonClass.T11.QuotedStr(listDevSn[i]);
                else
                    sn = sn + "," + CommonClass.T11.QuotedStr(listDevSn[i]);

            }
            var strSql = string.Format("update Device set       ATTLOGStamp = '0'  where DevSN in (" + sn + ")");

            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }


        public void UpdateOperLogStamp(string dbname, string stamp, string devSN)
        {
            // Same effect as UpdateOPERLOGStamp, but as an instance method with no empty-dbname
            // check; the placeholders receive the QuotedStr output.
            var strSql = string.Format(@"
update Device set 
      OPERLOGStamp ={0}
 where DevSN={1};
", CommonClass.T11.QuotedStr(stamp), CommonClass.T11.QuotedStr(devSN));

            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }
        public void UpdateErrorLogStamp(string dbname, string stamp, string devSN)
        {
            // Writes ERRORLOGStamp, a column that FillDeviceFromDataRow and AddAccess neither read
            // nor write. The table must have this column for the statement to run.
            var strSql = string.Format(@"
update Device set 
      ERRORLOGStamp = {0} 
 where DevSN={1};
", CommonClass.T11.QuotedStr(stamp), CommonClass.T11.QuotedStr(devSN));
            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }
        public void UpdateAttPhotoStamp(string dbname, string stamp, string devSN)
        {
            // The instance counterpart of UpdateATTPHOTOStamp, with no empty-dbname check.
            var strSql = string.Format(@"
update Device set 
      ATTPHOTOStamp = {0}
 where DevSN={1};
", CommonClass.T11.QuotedStr(stamp), CommonClass.T11.QuotedStr(devSN));

            SqliteHelper2.Exec_S_Access(dbname, strSql.ToString());
        }
        public static List<string> GetAllDevSN(string dbname)
        {
            var strSql = string.Format("select DevSN,[ID],DevName from Device;");

            var mylist = new List<string>();

            var dt = SqliteHelper2.OpenRecordSet(dbname, strSql);
            // A failed query returns an empty list, not null.
            if (dt == null)
                return mylist;
            foreach (DataRow sdr in dt.Rows)
            {
                // Each entry is "DevSN:ID:DevName", read by column position 0, 1 and 2. A DBNull
                // value prints as an empty string, so serial ABC with ID 3 and no name gives
                // "ABC:3:".
                strSql = sdr[0].ToString() + ":" + sdr[1].ToString() + ":" + sdr[2].ToString();
                mylist.Add(strSql);
            }
            return mylist;
        }
    }
}
