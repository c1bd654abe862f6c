/*
 * Declares the shared data shapes of the data layer: two enums for how a terminal is reached and
 * which database engine is configured, and mutable structs for a database configuration, one
 * terminal session's settings, server mode and limit flags, a pushed attendance event, an employee
 * transaction and a device's capabilities. None of them has behaviour, so any rules between fields
 * are kept by the code that fills them. Because they are structs, assigning one copies its value
 * fields and nested structs, while list fields stay shared references.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Dal;


namespace Dal
{
    /// <summary>
    /// How a terminal is reached. The numeric values may be stored, so keep them fixed.
    /// </summary>
    public enum ConnType


    {
        /// <summary>
        /// Serial is 0, so a ConnectionRecord created without setting conntype reads as Serial.
        /// </summary>
        Serial = 0,
        Modem = 1,
        TCP = 2
    };
    /// <summary>
    /// The values are not contiguous, since 2 and 3 are unused. Stored numbers map directly to
    /// these members.
    /// </summary>
    public enum DBConnType
    {
        /// <summary>
        /// Access is 0, so a new DBData whose dbtype was never set reads as Access.
        /// </summary>
        Access = 0,
        SQLServer = 1,
        /// <summary>
        /// Casting a stored 2 or 3 to this enum does not throw in C#. It gives an unnamed value
        /// that matches none of the members.
        /// </summary>
        MySQL = 4,
        SqlLite = 5,
    }

    /// <summary>
    /// Describes one configured database. GetAll picks its SQL dialect from ISAccess alone.
    /// </summary>
    public struct DBData
    {
        /// <summary>
        /// In a new DBData every field starts at its default: numbers 0, flags false and strings
        /// null.
        /// </summary>
        public int DBID;
        public int group_Id;
        public String Company, Remark;
        public String DBName;
        public String Access_DBPath;
        public string SQL_UserID;
        public string SQL_Password;
        public string connectionstring;
        public string SQL_ServerName;
        public string SQL_DBNAme;

        public bool ISAccess;
        /// <summary>
        /// Windows and SQL Server authentication are two independent flags. The struct itself does
        /// not stop both being true or both false.
        /// </summary>
        public bool ISWindowsAuthentication;
        public bool ISSQLServerAuthentication;
        public bool ISActive;
        public bool IsStandAloneMode;
        public string DriverName;
        public string ConnectionType;
        public int PortNo;
        //0 access 1 sqlserver
        public int ConnectionTypei;
        /// <summary>
        /// dbtype, ConnectionTypei and ISAccess are separate fields, and nothing in the struct
        /// keeps them in step, so code that sets one must set the others to match.
        /// </summary>
        public DBConnType dbtype;
    }
    /// <summary>
    /// The per-connection settings for one terminal session. Many numeric settings are held as
    /// strings.
    /// </summary>
    public struct ConnectionRecord
    {
        public string clientAccessDBPath;
        public string clientAccessDBName;
        public bool ISAccess;
        public bool testMode;
        public bool testModeLastCheck;
        public bool fullmode;

        public int testNo;
        /// <summary>
        /// As a struct field, this list reference is shared by any copies of the record.
        /// </summary>
        public List<OutFilesRec> outFiles;
        /// <summary>
        /// Like outFiles, these two lists start null in a new record and are shared between copies,
        /// so they must be created before use.
        /// </summary>
        public List<TClock_record> LimitedClockNo;
        public List<TClock_record> LimitedClockSerial;

        /// <summary>
        /// Defaults to ConnType.Serial when left unset, because Serial is 0.
        /// </summary>
        public ConnType conntype;
        public string deviceId;
	public bool RunFullMode; 
	public bool ResetClock; 

        public bool Connected;
        public string ProccessName;
        public string ParentFolder;
        public string StartDate;
        public string Enddate;
        public string Selected_Badge;
        public string BaudeRate;
        public string COM;
        public string IS_Access_Control;
        public string Phone_No;
        public string Dial_Mode;
        public string Init_Str;
        public string WAIT;
        public string timeout;
        public string Password;
        public string User_Name;
        public string TCP_Port;
        public string IP_Address;
        public string IS_TFT;
        public string IS_New_BoiStar_SDK;
        public string IS_Use_ssl;
        public string IS_Debug_Message_File;

        /// <summary>
        /// A nested struct, so copying a ConnectionRecord copies devSpecs by value, unlike the list
        /// fields above.
        /// </summary>
        public TDevice_record devSpecs;
        public bool PullStarted;
        public bool Iservermode;
        public bool IsPausedOnlineview;
        public bool IsEnableGetLogCounts;
    }
    /// <summary>
    /// Server-wide mode and licence-limit flags.
    /// </summary>
    public struct ServerManager
    {
        public bool ISAccess;
        public bool IsStanaloneServer;//0 independent 1.server
        public bool ISKeyAccess;

        public bool ISClockLimited;

        public bool ISSerialLimited;
        /// <summary>
        /// Both limits start at 0 in a new ServerManager, whatever the ISSerialLimited and
        /// ISClockLimited flags say.
        /// </summary>
        public int SerialLimitedClockNo;
        public int ClockLimitedClockNo;

    }
    /// <summary>
    /// One pushed attendance event. Every field, including AttTime, is a string, so times must be
    /// parsed before they are compared or sorted.
    /// </summary>
    public struct TPush_record
    {
        public string DeviceID;
        public string EnrollNumber;
        public string Status;
        public string VerifyMode;
        public string WorkCode;

        public string AttTime;
    }
    public struct TEmp_Trans_Rec
    {
        public string Emp_id;
        public string Badge;
        public string SerialAmano_id;
        public string Emp_name;
        public string Trans_Date;
        public string Trans_Time;
        /// <summary>
        /// Trans_type is the only field here that is not a string. Date and time are kept as two
        /// separate strings.
        /// </summary>
        public TTrans_Type Trans_type;
        public string EmpPhoto;
        public string Clock_id;
        public string Firm_Id;
        public string OverLap;
    }
    /// <summary>
    /// Device capacity and capability values, all held as strings as reported, including the
    /// counts.
    /// </summary>
    public struct TDevice_record
    {
        public string ID;
        public string DeviceName;
        public string MAC;
        public string TransactionCount;
        public string MaxAttLogCount;
        /// <summary>
        /// Counts such as UserCount and MaxUserCount are strings, so comparing them as text
        /// misorders them. For example, "9" sorts after "10".
        /// </summary>
        public string UserCount;
        public string MaxUserCount;
        public string PhotoFunOn;
        public string MaxUserPhotoCount;
        public string FingerFunOn;
        public string AlgVer;
        public string FPVersion;
        public string MaxFingerCount;
        public string FPCount;
        public string FaceFunOn;
        public string FaceVersion;
        public string MaxFaceCount;
        public string FaceCount;
        public string FvFunOn;
        public string FvVersion;
        public string MaxFvCount;
        public string FvCount;
        public string PvFunOn;
        public string PvVersion;
        public string MaxPvCount;
        public string PvCount;
        public string MainTime;
        public string FlashSize;
        public string FreeFlashSize;
        public string Language;
        public string VOLUME;
        public string DtFmt;
        public string IPAddress;
        public string IsTFT;
        public string Platform;
        public string Brightness;
        public string BackupDev;
        public string OEMVendor;
        public string FWVersion;
        public string PushVersion;
        public string CardProtFormat;
        public string ZKFPVersion;
        public string SerialNumber;
        public string IsSupportNFC;
        public string AccSupportFunList;
        public string DSTF;
        public string Reader1IOState;
        public string MultiCardInterTimeFunOn;
        public string MachineTZFunOn;
        public string MaxMCUCardBits;
        public string authKey;
        public string BioPhotoFun;
        public string BioDataFun;
        public string VisilightFun;
    }
}
