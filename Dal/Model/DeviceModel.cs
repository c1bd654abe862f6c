/*
 * Settings and state of one device, a plain property bag. DevSN is the serial that other records
 * use to name their device, as BioData, UserInfoModel, DeviceCmdModel and WorkcodeModel do;
 * CommonClass.FillAllDevSNToCmbo shows devices as "DevName|DevSN". AttLogModel instead holds the
 * serial in DeviceID. Most values are kept as text, even ones that look numeric, so callers parse
 * them as needed. LastRequestTime is non-nullable and reads DateTime.MinValue until it is set.
 */
using System;

namespace Model
{
    public class DeviceModel
    {
        public int ID { get; set; }
        public string DevSN { get; set; }
        public string DeviceSN { get; set; }
        public string DevName { get; set; }
        public string DevIP { get; set; }
        public string DevMac { get; set; }
        public string DevFirmwareVersion { get; set; }
        public string DevFPVersion { get; set; }
        public string FirmVer { get; set; }
        public string DeviceType { get; set; }
        public string MachineType { get; set; }
        public int TerminalID { get; set; }
        public string TimeZone { get; set; }
        public string TransFlag { get; set; }
        public string TransTables { get; set; }
        public string Realtime { get; set; }
        public string Delay { get; set; }
        public string ErrorDelay { get; set; }
        public string TransTimes { get; set; }
        /// <summary>
        /// TransInterval, Timeout and SyncTime are ints, whereas Delay, ErrorDelay and TransTimes
        /// above are strings.
        /// </summary>
        public int TransInterval { get; set; }
        public int Timeout { get; set; }
        public int SyncTime { get; set; }
        public string Encrypt { get; set; }
        public string Stamp { get; set; }
        public string ATTLOGStamp { get; set; }
        public string OPERLOGStamp { get; set; }
        public string ATTPHOTOStamp { get; set; }
        public string SessionID { get; set; }
        public DateTime LastRequestTime { get; set; }
        public string VendorName { get; set; }
        public string PushVersion { get; set; }
        public string RegistryCode { get; set; }
        public int UserCount { get; set; }
        public int FpCount { get; set; }
        public int AttCount { get; set; }
        public int AccCount { get; set; }
        public string AccSupportFunList { get; set; }
        public string MaxPackageSize { get; set; }
        public string MultiBioDataSupport { get; set; }
        public string MultiBioPhotoSupport { get; set; }
        public string MultiBioVersion { get; set; }
        public string MultiBioCount { get; set; }
        public string MaxMultiBioDataCount { get; set; }
        public string MaxMultiBioPhotoCount { get; set; }
        /// <summary>
        /// DateFmtFunOn is the only int among the FunOn flags; the other flags are strings.
        /// </summary>
        public int DateFmtFunOn { get; set; }
        public string IRTempDetectionFunOn { get; set; }
        public string MaskDetectionFunOn { get; set; }
        public string UserPicURLFunOn { get; set; }
    }
}
