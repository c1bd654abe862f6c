using Microsoft.VisualBasic;
using Model;
using System.Data.SQLite;
using System.Windows.Forms;

namespace Dal
{
    /// <summary>
    /// 用于存储输出文件路径的结构体
    /// </summary>
    public struct OutFilesRec
    {
        /// <summary>
        /// 设备序列号
        /// </summary>
        public string DevSn;
        /// <summary>
        /// 数据库名称
        /// </summary>
        public string DBName;
        /// <summary>
        /// 输出文件路径
        /// </summary>
        public string outPutFileName;

        /// <summary>
        /// 初始化OutFilesRec结构体
        /// </summary>
        /// <param name="DevSn">设备序列号</param>
        /// <param name="DBName">数据库名称</param>
        /// <param name="outPutFileName">输出文件路径</param>
        public OutFilesRec(string DevSn, string DBName, string outPutFileName)
        {
            // Plain field copy; as a struct, a copy of the record is independent of the original.
            this.DevSn = DevSn;
            this.DBName = DBName;
            this.outPutFileName = outPutFileName;
        }
    }
    /// <summary>
    /// 用于存储考勤机信息的结构体
    /// </summary>
    public struct TClock_record
    {
        /// <summary>
        /// 设备ID
        /// </summary>
        public string DeviceID;
        /// <summary>
        /// 考勤机名称
        /// </summary>
        public string ClockName;
        /// <summary>
        /// 考勤机序列号
        /// </summary>
        public string ClockSerial;
        /// <summary>
        /// 数据库名称
        /// </summary>
        public string DBName;

        /// <summary>
        /// 考勤机结构体初始化
        /// </summary>
        /// <param name="DeviceID">设备ID</param>
        /// <param name="ClockName">考勤机名称</param>
        /// <param name="ClockSerial">考勤机序列号</param>
        /// <param name="DBName">数据库名称</param>
        public TClock_record(string DeviceID, string ClockName, string ClockSerial, string DBName)
        {
            // Fields are stored as given; none is checked or normalised.
            this.DeviceID = DeviceID;
            this.ClockName = ClockName;
            this.ClockSerial = ClockSerial;
            this.DBName = DBName;
        }
    }
}
