/*
 * Holds the text of commands for attendance and access-control devices, lookup tables that turn
 * device option names and numeric log codes into readable text, and one method that records a
 * command for a device. Each constant is either a fixed command or a template whose tab-separated
 * Key=value fields are filled in before sending. Every list method builds and returns a new
 * dictionary on each call, so a caller can change its copy without affecting other callers.
 * SendCommands takes command text that is already finished, pairs it with a device serial number
 * and the current time, and passes it to the data layer.
 */
using System;
using System.Collections.Generic;

namespace SelsaVio.Commu
{
    /// <summary>
    /// Static store of command strings and lookup tables; it keeps no state between calls, so its
    /// members can be used in any order.
    /// </summary>
    class Commands
    {


        public const string Command_INFO = "INFO";//打开设备的信息
        public const string Command_REBOOT = "REBOOT";//重启设备
        /// <summary>
        /// The trailing space is part of the constant, so user data appended directly after it is
        /// already separated from the keyword.
        /// </summary>
        public const string Command_UPDATE_USERINFO = "UPDATE USERINFO ";//后跟用户信息
        public const string Command_Check = "CHECK";//服务器检查有没有相关命令
        public const string Command_ClearLog = "CLEAR LOG";//清空命令日志，对考勤记录和操作记录无影响
        public const string Command_ClearData = "CLEAR DATA";//清空用户信息和考勤数据
        public const string Command_ClearPHOTO = "CLEAR PHOTO";//清空照片数据
        public const string Command_ClearAllUSERINFO = "CLEAR ALL USERINFO";//清空所有用户信息
        public const string Command_ClearAllBELL = "CLEAR ALL BELL";//清空所有闹钟
        public const string Command_RESETALLFUNCKEYS = "RESET ALL FUNCKEYS";//恢复功能键为默认设置
        public const string Command_RESETALLTIMEZONE = "RESET ALL TIMEZONE";//清除所有时区设置
        /// <summary>
        /// Numbered placeholders map in order to the Key= fields, and the fields are separated by
        /// tab characters. For example, the values 1001, Ann, 0, an empty password, an empty card,
        /// 1 and 1 fill PIN, Name, Pri, Passwd, Card, Grp and TZ in that order.
        /// </summary>
        public const string Command_UserInfo = "DATA UPDATE USERINFO PIN={0}\tName={1}\tPri={2}\tPasswd={3}\tCard={4}\tGrp={5}\tTZ={6}";//修改用户信息
        public const string Command_AddorModifyUserExtended = "DATA  UPDATE USEREXTINFO PIN={0}\tRecheckMin={1}\tLockoutOverride={2}\tUser1to1FpThreshold={3}";//修改用户扩展信息
        public const string Command_FingerTmp = "DATA UPDATE FINGERTMP PIN={0}\tFID={1}\tSize={2}\tValid={3}\tTMP={4}";//修改指纹模板
        public const string Command_FaceTmp = "DATA UPDATE FACE PIN={0}\tFID={1}\tSIZE={2}\tVALID={3}\tReserved={4}\tTMP={5}";//修改人脸模板
        /// <summary>
        /// Takes ten arguments, {0} to {9}, in the order Pin, No, Type, Index, Valid, Duress,
        /// MajorVer, MinorVer, Format, Tmp. A call with fewer arguments makes composite formatting
        /// throw a FormatException.
        /// </summary>
        public const string Command_BioDataTmp = "DATA UPDATE biodata Pin={0}\tNo={1}\tType={2}\tIndex={3}\tValid={4}\tDuress={5}\tMajorVer={6}\tMinorVer={7}\tFormat={8}\tTmp={9}";//上传生物模板。
        public const string Command_DeleteUser = "DATA DELETE USERINFO PIN={0}";//删除用户
        public const string Command_DeleteFinger = "DATA DELETE FINGERTMP PIN={0}\tFID={1}";//删除用户指定指纹
        public const string Command_DeleteFingerUserAllTemplate = "DATA DELETE FINGERTMP PIN={0}";//删除用户所有指纹
        public const string Command_DeleteFingerAllTemplates = "DATA DELETE FINGERTMP";//删除所有用户指纹
        public const string Command_SendSMS = "DATA UPDATE SMS MSG={0}\tTAG={1}\tUID={2}\tMIN={3}\tStartTime={4}";//发送短信到设备
        public const string Command_SendUSERSMS = "DATA UPDATE USER_SMS PIN={0}\tUID={1}";//发送用户短信
        public const string Command_DeleteSMS = "DATA DELETE SMS";//删除所有短信
        public const string Command_DeleteSMSUId = "DATA DELETE SMS UID={0}";//删除指定序号短信
        public const string Command_EnrollFP = "ENROLL_FP PIN={0}\tFID={1}\tRETRY={2}\tOVERWRITE={3}";//登记指纹
        /// <summary>
        /// {0} and {1} are separated by a tab, like the fields in the other templates.
        /// </summary>
        public const string Command_PutFile = "PutFile {0}\t{1}";//上传文件用于更新固件或广告等
        public const string Command_ReloadOptions = "RELOAD OPTIONS";//重新加载设备选项，建议上传设备选项到设备后自行重启，而不是调用这个命令
        /// <summary>
        /// Has the same text as Command_SetDeviceOption. In both, {0} is the option key and {1} is
        /// the value written after the equals sign.
        /// </summary>
        public const string Command_SetIpAdress = "SET OPTION {0}={1}";//设置设备ip，给予程序后续修改
        public const string Command_SetDeviceOption = "SET OPTION {0}={1}";//设置设备选项，给予程序后续修改
        public const string Command_SendUserPictToDevice = "DATA UPDATE USERPIC PIN={0}\tSize={1}\tContent={2}";//发送服务器有设备没有的人脸照片到设备
        public const string Command_UserPicture = "DATA DELETE USERPIC PIN={0}";//删除用户照片
        public const string Command_DeleteFace = "DATA DELETE FACE PIN={0}";//删除用户人脸信息
        public const string Command_Unknown = "UNKNOWN";//未知指令
        public const string Command_Department = "DATA UPDATE DEPT DID={0}\tNAME={1}";//修改部门信息
        public const string Command_UploadUSERPIC = "DATA QUERY USERPIC PIN={0}";//下载用户照片
        public const string Command_QueryUSERINFO = "QUERY USERINFO PIN={0}";//下载指定用户信息
        public const string Command_QueryUSERINFOAll = "QUERY USERINFO";//下载所有用户信息
        public const string Command_UpdateUSERPIC = "DATA UPDATE USERPIC PIN={0}\tSize={1}\tContent={2}";//用户照片
        public const string Command_UpdateWORKCODE = "DATA UPDATE WORKCODE Code={0}\tName={1}";//更新工作编码
        public const string Command_QueryWORKCODE = "DATA QUERY WORKCODE";//查询所有工作编码
        public const string Command_DeleteAllWorkCode = "DATA DELETE WORKCODE";//删除所有工作编码
        public const string Command_DeleteWORKCODEId = "DATA DELETE WORKCODE CODE={0}";//删除指定工作编码
        /// <summary>
        /// Unlike the numbered templates above, the JOBCODE, TIPCODE and TIMEZONE templates mark
        /// their fields with %d for numbers and %s for text.
        /// </summary>
        public const string Command_UpdateJOBCODEGROUP = "DATA UPDATE JOBCODEGROUP ID=%d\tName=%s\tEnable=%d";//更新职位代码组
        public const string Command_UpdateJOBCODE = "DATA UPDATE JOBCODE Number=%d\tName=%s\tJobCodeGroupId=%d";//更新职位代码
        public const string Command_DeleteJOBCODEGROUP = "DATA DELETE JOBCODEGROUP ID=%d";//删除指定代码组
        public const string Command_DeleteJOBCODE = "DATA DELETE JOBCODE Number=%d\tJobCodeGroupId =%d";//删除指定职位代码组
        public const string Command_UpdateTIPCODE = "DATA UPDATE TIPCODE ID=%d\tName=%s\tEnable=%d";//更新提示码
        public const string Command_UpdateTIMEZONE = "DATA UPDATE TIMEZONE TZID=%d\tTIME=%s";//更新时间组
        public const string Command_DeleteTIMEZONEAll = "DATA DELETE TIMEZONE";//删除所有时间组
        public const string Command_DeleteTIMEZONE = "DATA DELETE TIMEZONE TZID=%d";//删除时间组指定时间段
        public const string Command_AC_UNLOCK = "AC_UNLOCK";//远程开门
        public const string Command_AC_UNALARM = "AC_UNALARM";//取消报警和开锁信号

        public const string Command_GetFile = "GetFile SourceFilePath";//这个指令必须TargetFileName 与SourceFilePath路径中的服务器文件名一致









        /// <summary>
        /// Builds a map from device option key to an English description of that option.
        /// Dictionary.Add throws ArgumentException on a repeated key, so every key added here must
        /// be unique.
        /// </summary>
        public static Dictionary<string, string> GetListDeviceOptions()
        {
            Dictionary<string, string> list = new Dictionary<string, string>();

            list.Add("IPAddress", "Device IP address");
            list.Add("NetMask", "Device subnet mask");
            list.Add("GATEIPAddress", " Device gateway address");
            list.Add(" VOLUME", "Volume");
            // %02X prints each byte as two uppercase hex digits, so the stored address looks like
            // 00:1A:2B:3C:4D:5E.
            list.Add("MAC", " Ethernet MAC address of the device, its C language format is: %02X:%02X:%02X:%02X:%02X:%02X");
            list.Add("CardKey", "  Mifare card encrypted password");
            list.Add(" DeviceID", " Device ID number");
            list.Add("LockOn", " LockOn duration");
            list.Add("AlarmAttLog", " Attendance record alarm");
            list.Add("AlarmReRec", "  The shortest time interval between two repeated check-ins"); 
            list.Add("RS232BaudRate", "  RS232/RS485 baud rate");
            // Example of the Hours×256+Minutes encoding: 18:30 gives 18×256+30 = 4638. Decoding
            // 4638 gives 4638/256 = 18 hours and 4638%256 = 30 minutes.
            list.Add("AutoPowerOff", " Automatic power-off time, with the format:Hours×256+Minutes The following time setting items all follow the above formats.");
            list.Add("AutoPowerOn", " Automatic power-on time");
            list.Add("AutoPowerSuspend", " Automatic power-suspended time");
            // A single entry covers the whole AutoAlarm1 to AutoAlarm50 range, so looking up a key
            // such as AutoAlarm1 finds nothing in this map.
            list.Add("AutoAlarm1～AutoAlarm50", "      50 automatic alarm time");
            list.Add("IdlePower", " Idle setting");
            list.Add("IdleMinute", " Idle time (in minutes)");

            list.Add("RS232On", " Rs232 ON or OFF");
            list.Add("RS485On", " Rs485 ON or OFF");
            list.Add("UnlockPerson", " The number of unlocking persons");
            list.Add("OnlyPINCard", "  Read-only Mifare ID card");
            list.Add("HiSpeedNet", " Network speed");
            list.Add("Must1To1", " Only 1:1 fingerprint authentication is allowed");
            list.Add("ODD", " Unlock time, overdue will cause alarm on");
            list.Add("DSM", " AADelay");
            list.Add("DUHK", " Forced alarm help key is ON or OFF");
            list.Add("DU11", " 1:1 fingerprint authentication can cause forced alarm");
            list.Add("DU1N", "  1:N fingerprint authentication can cause forced alarm");
            list.Add("DUPWD", " Password authentication can cause forced alarm");
            list.Add("DUAD", " The extended alarm time (in seconds) when the forced alarm is on");
            list.Add("LockPWRButton", " Power-off button lock");
            list.Add("SUN", " Whether sending out a message to other devices within the network, when the device starts up.");
            list.Add("I1NFrom", " Setting 1: The starting user ID number of the N fingerprint authentication mode");
            list.Add("I1NTo", " Setting 1: The ending user ID number of the N fingerprint authentication mode");
            list.Add("I1H", " 1：H function is ON or OFF");
            list.Add("I1G", " 1：G function is ON or OFF");
            list.Add("KeyPadBeep", " Key pad beep is ON or OFF");
            list.Add("WorkCode", " WorkCode function is ON or OFF");
            list.Add("AAVOLUME", " Alarm volume");
            list.Add("DHCP", " DHCP function is ON or OFF");
            list.Add("EnableProxyServer", " HTTP proxy server is ON or OFF");
            list.Add("ProxyServerIP", " HTTP proxy server IP address");
            list.Add("ProxyServerPort", " HTTP proxy server port");
            list.Add("PrinterOn", " Printing mode is ON or OFF");
            list.Add("DefaultGroup", " Default group number");
            list.Add("GroupFpLimit", " Number limit of fingerprint in each group");
            list.Add("WIFI", " WiFi is ON");
            list.Add("wifidhcp", " DHCP function of WiFi is ON or OFF");
            list.Add("AmPmFormatFunOn", " AM/PM format is ON or OFF on the main interface");
            list.Add("AntiPassbackOn", " Anti-passback function is ON or OFF");
            list.Add("MasterSlaveOn", " Master-slave function is ON or OFF");
            list.Add("ImeFunOn", " T9 text input method is ON or OFF");


            // These three entries describe the server and API ports and address that the device
            // connects to or exposes, not settings of the device's own hardware.
            list.Add("WebServerIP", " PUSH SDK Web server’s IP address");
            list.Add("WebServerPort", " PUSH SDK Web server port");
            list.Add("ApiPort", " DataAPI SDK port");
            list.Add("DelRecord", " The number of automatically deleted old attendance records when the attendance records are full");
            return list;
        }

 


        /// <summary>
        /// Maps a display name to command text. Most entries are complete commands with no fields.
        /// The two SET OPTION entries are templates and UPDATE_USERINFO is a prefix, so those three
        /// need more text before they are sent. Each key and its value also appear, unchanged, in
        /// GetUpdateListCommands.
        /// </summary>
        public static Dictionary<string, string> GetListCommands()
        {
            Dictionary<string, string> list = new Dictionary<string, string>();

            // Two different keys may hold the same value, because only keys must be unique. Both
            // of these entries give back the same SET OPTION template.
            list.Add("SetIpAdress", Command_SetIpAdress);
            list.Add("SetDeviceOption", Command_SetDeviceOption);
            // For INFO, REBOOT, AC_UNLOCK and AC_UNALARM, the command text is also used as the
            // key.
            list.Add(Command_INFO, Command_INFO);
            list.Add(Command_REBOOT, Command_REBOOT);



            list.Add("UPDATE_USERINFO", Command_UPDATE_USERINFO);
            list.Add("Check", Command_Check);
            list.Add("ClearLog", Command_ClearLog);
            list.Add("ClearData", Command_ClearData);
            list.Add("ClearPHOTO", Command_ClearPHOTO);
            list.Add("ClearAllUSERINFO", Command_ClearAllUSERINFO);
            list.Add("ClearAllBELL", Command_ClearAllBELL);
            list.Add("RESETALLFUNCKEYS", Command_RESETALLFUNCKEYS);
            list.Add("RESETALLTIMEZONE", Command_RESETALLTIMEZONE);


            list.Add("DeleteFingerAllTemplates", Command_DeleteFingerAllTemplates);
            list.Add("DeleteSMS", Command_DeleteSMS);
            list.Add("ReloadOptions", Command_ReloadOptions);

            list.Add("DeleteAllWorkCode", Command_DeleteAllWorkCode);
            list.Add("DeleteTIMEZONEAll", Command_DeleteTIMEZONEAll);

            list.Add(Command_AC_UNLOCK, Command_AC_UNLOCK);
            list.Add(Command_AC_UNALARM, Command_AC_UNALARM);


            return list;
        }



        /// <summary>
        /// Covers every entry of GetListCommands and adds the templates for user, biometric, SMS,
        /// picture, work-code, job-code and time-zone data. As a result, many values here contain
        /// placeholders and must be filled before they are sent.
        /// </summary>
        public static Dictionary<string, string> GetUpdateListCommands()
        {
            Dictionary<string, string> list = new Dictionary<string, string>();
            list.Add(Command_INFO, Command_INFO);
            list.Add(Command_REBOOT, Command_REBOOT);



            list.Add("UPDATE_USERINFO", Command_UPDATE_USERINFO);
            list.Add("Check", Command_Check);
            list.Add("ClearLog", Command_ClearLog);
            list.Add("ClearData", Command_ClearData);
            list.Add("ClearPHOTO", Command_ClearPHOTO);
            list.Add("ClearAllUSERINFO", Command_ClearAllUSERINFO);
            list.Add("ClearAllBELL", Command_ClearAllBELL);
            list.Add("RESETALLFUNCKEYS", Command_RESETALLFUNCKEYS);
            list.Add("RESETALLTIMEZONE", Command_RESETALLTIMEZONE);

            // These templates expect the argument order that is set by their constants. A key only
            // selects the template; it checks none of the arguments.
            list.Add("UserInfo", Command_UserInfo);
            list.Add("AddorModifyUserExtended", Command_AddorModifyUserExtended);
            list.Add("FingerTmp", Command_FingerTmp);
            list.Add("FaceTmp", Command_FaceTmp);
            list.Add("BioDataTmp", Command_BioDataTmp);

            list.Add("DeleteUser", Command_DeleteUser);
            list.Add("DeleteFinger", Command_DeleteFinger);
            list.Add("DeleteFingerUserAllTemplate", Command_DeleteFingerUserAllTemplate);
            list.Add("DeleteFingerAllTemplates", Command_DeleteFingerAllTemplates);
            list.Add("SendSMS", Command_SendSMS);
            list.Add("SendUSERSMS", Command_SendUSERSMS);
            list.Add("DeleteSMS", Command_DeleteSMS);
            list.Add("DeleteSMSUId", Command_DeleteSMSUId);
            list.Add("EnrollFP", Command_EnrollFP);
            list.Add("PutFile", Command_PutFile);
            list.Add("ReloadOptions", Command_ReloadOptions);
            list.Add("SetIpAdress", Command_SetIpAdress);
            list.Add("SetDeviceOption", Command_SetDeviceOption);

            // The value is Command_UpdateUSERPIC. Its text is the same as
            // Command_SendUserPictToDevice, so the command sent is the same either way.
            list.Add("SendUserPictToDevice", Command_UpdateUSERPIC);
            list.Add("UserPicture", Command_UserPicture);
            list.Add("DeleteFace", Command_DeleteFace);

            // Gives the UNKNOWN text as an ordinary command, keyed like the others.
            list.Add("Unknown", Command_Unknown);
            list.Add("Department", Command_Department);
            list.Add("UploadUSERPIC", Command_UploadUSERPIC);
            list.Add("QueryUSERINFO", Command_QueryUSERINFO);
            list.Add("QueryUSERINFOAll", Command_QueryUSERINFOAll);
            list.Add("UpdateUSERPIC", Command_UpdateUSERPIC);
            list.Add("UpdateWORKCODE", Command_UpdateWORKCODE);
            list.Add("QueryWORKCODE", Command_QueryWORKCODE);
            list.Add("DeleteAllWorkCode", Command_DeleteAllWorkCode);
            list.Add("DeleteWORKCODEId", Command_DeleteWORKCODEId);
            list.Add("UpdateJOBCODEGROUP", Command_UpdateJOBCODEGROUP);
            list.Add("UpdateJOBCODE", Command_UpdateJOBCODE);
            list.Add("DeleteJOBCODEGROUP", Command_DeleteJOBCODEGROUP);
            list.Add("DeleteJOBCODE", Command_DeleteJOBCODE);
            list.Add("UpdateTIPCODE", Command_UpdateTIPCODE);
            list.Add("UpdateTIMEZONE", Command_UpdateTIMEZONE);
            list.Add("DeleteTIMEZONEAll", Command_DeleteTIMEZONEAll);
            list.Add("DeleteTIMEZONE", Command_DeleteTIMEZONE);
            list.Add(Command_AC_UNLOCK, Command_AC_UNLOCK);
            list.Add(Command_AC_UNALARM, Command_AC_UNALARM);
            // The value is the literal GetFile SourceFilePath text, so the path part is sent
            // exactly as written unless the caller replaces it.
            list.Add("GetFile", Command_GetFile);

            return list;
        }

        /// <summary>
        /// Maps the verification-mode code in an attendance record to readable text. Codes fall
        /// into two families, 0–25 with 200, and 128–150. Values in between, such as 26–127 or
        /// 145–147, have no entry.
        /// </summary>
        public static Dictionary<int, string> GetAttLogVerificationList()
        {
            // Indexing the returned map with a code that has no entry, such as 30, throws
            // KeyNotFoundException. TryGetValue returns false instead, so a record with an
            // unlisted code can still be processed.
            Dictionary<int, string> list = new Dictionary<int, string>();
            list.Add(0, "Vein, face, fingerprint, card, or password (automatically identified)");
            list.Add(1, "Fingerprint only ");
            list.Add(2, "User ID ");
            list.Add(3, "Password only ");
            list.Add(4, "Card only ");
            list.Add(5, "Fingerprint or password ");
            list.Add(6, "Fingerprint or card ");
            list.Add(7, "Card or password ");
            list.Add(8, "User ID and fingerprint ");
            list.Add(9, "Fingerprint and password ");
            list.Add(10, "Card and fingerprint ");
            list.Add(11, "Card and password ");
            list.Add(12, "Fingerprint, password, and card ");
            list.Add(13, "User ID, fingerprint, and password ");
            list.Add(14, "User ID and fingerprint, or card and fingerprint ");
            list.Add(15, "Face ");
            list.Add(16, "Face and fingerprint ");
            list.Add(17, "Face and password ");
            list.Add(18, "Face and card ");
            list.Add(19, "Face, fingerprint, and card ");
            list.Add(20, "Face, fingerprint, and password ");
            list.Add(21, "Finger vein");
            list.Add(22, "Finger vein and password");
            list.Add(23, "Finger vein and card ");
            list.Add(24, "Finger vein, password, and card ");
            list.Add(25, "Palm ");
            // The order in which keys are added does not affect lookup, so adding 200 before 128
            // changes nothing.
            list.Add(200, "Other ");
            list.Add(128, "Finger | Badge | Password");
            list.Add(129, "Finger");
            list.Add(130, "PIN");
            list.Add(131, "Password");
            list.Add(132, "Badge");
            list.Add(133, "Finger | Password");
            list.Add(134, "Finger | Badge");
            list.Add(135, "Badge | Password");
            list.Add(136, "PIN & Fingerprint");
            list.Add(137, "Finger & Password");
            list.Add(138, "Badge & Finger");
            list.Add(139, "Badge & Password");
            list.Add(140, "Badge & Password & Finger");
            list.Add(141, "PIN & Password & Finger");
            list.Add(142, "PIN Finger | Badge Finger");
            list.Add(143, "PIN | Badge");
            list.Add(144, " Non-validation PIN or Non-validation Badge or  Non-val PIN | Non-val Badge");
            list.Add(148, "Face");
            list.Add(149, "Face & Card");
            list.Add(150, "Face & Pin");
            return list;
        }
        /// <summary>
        /// Maps the attendance status code to text. Codes 0 to 5, 8 and 9 have entries; 6 and 7 do
        /// not, so a lookup of those codes fails the same way as an unlisted verification code.
        /// </summary>
        public static Dictionary<int, string> GetAttlogStatusList()
        {
            Dictionary<int, string> list = new Dictionary<int, string>();
            list.Add(0, "Clock In");
            list.Add(1, "Clock out");
            list.Add(2, "Out");
            list.Add(3, "Return from an out");
            list.Add(4, "Clock in for overtime");
            list.Add(5, "Clock out for overtime");
            list.Add(8, "Meal start");
            list.Add(9, "Meal end");
            return list;

        }
        /// <summary>
        /// Maps operation-log type codes 0 to 32 to text, with no gaps in the range, giving 33
        /// entries. Any code above 32 has no entry.
        /// </summary>
        public static Dictionary<int, string> GetOPerlogOpTypeList() 
        {
            Dictionary<int, string> list = new Dictionary<int, string>();
            list.Add(0, "Power ON Device");
            list.Add(1, "Power OFF Device");
            list.Add(2, "Fail Verification");
            list.Add(3, "Generate an Alarm");
            list.Add(4, "Enter Menu");
            list.Add(5, "Modify Configuration");
            list.Add(6, "Enroll FingerPrint");
            list.Add(7, "Enroll Password");
            list.Add(8, "Enroll HID Card");
            list.Add(9, "Delete one User");
            list.Add(10, "Delete FingerPrint");
            list.Add(11, "Delete Password");
            list.Add(12, "Delete RF Card");
            list.Add(13, "Purge Data");
            list.Add(14, "Create MF Card");
            list.Add(15, "Enroll MF Card");
            list.Add(16, "Register MF Card");
            list.Add(17, "Delete MF Card");
            list.Add(18, "Clean MF Card");
            list.Add(19, "Copy Data to Card");
            list.Add(20, "Copy C. D. to Device");
            list.Add(21, "Set New Time");
            list.Add(22, "Factory Setting");
            list.Add(23, "Delete Att. Records");
            list.Add(24, "Clean Admin. Privilege");
            list.Add(25, "Modify Group Settings");
            list.Add(26, "Modify User AC Settings");
            list.Add(27, "Modify Time Zone");
            list.Add(28, "Modify Unlock Settings");
            list.Add(29, "Open Door Lock");
            list.Add(30, "Enroll one User");
            list.Add(31, "Modify FP Template");
            list.Add(32, "Duress Alarm");

            return list;
        }




        /// <summary>
        /// Records finished command text for the device with serial number devSN and returns the
        /// int result of DeviceCmdDal.Add. Nothing here formats a template, so text that still
        /// contains placeholders such as {0} is stored exactly as passed. The method hands the
        /// command to the data layer and opens no device connection itself.
        /// </summary>
        public static int SendCommands(string devSN, string commands)
        {
            Model.DeviceCmdModel sendingCmdEntity = new Model.DeviceCmdModel();
            sendingCmdEntity.DevSN = devSN;
            sendingCmdEntity.Content = commands;
            // DateTime.Now is local machine time, so CommitTime follows the server's time zone
            // rather than UTC.
            sendingCmdEntity.CommitTime = DateTime.Now;
            // The database name is chosen from both the serial number and the command text, so the
            // same device may be directed to different databases depending on the command.
            var currentDBName = Dal.SqliteHelper2.GetCurrentDBName(devSN, commands);
            return Dal.DeviceCmdDal.Add(currentDBName, sendingCmdEntity);
        }
    }
}
