/*
 * One punch row. AttLogDal.FromRow fills every property except DeviceName, UserName, statusstr and
 * VerifyModeStr, which stay null until a caller sets them. AttTime is a non-nullable DateTime, and
 * MaskFlag is the only int besides ID.
 */
using System;

namespace Model
{
    public class AttLogModel
    {
        public int ID { get; set; }
        public string PIN { get; set; }
        public DateTime AttTime { get; set; }
        public string Status { get; set; }
        public string Verify { get; set; }
        public string WorkCode { get; set; }
        public string Reserved1 { get; set; }
        public string Reserved2 { get; set; }
        public string DeviceID { get; set; }
        public string DeviceName { get; set; }
        public string UserName { get; set; }
        public string Temprature { get; set; }
        public int MaskFlag { get; set; }
        public string statusstr { get; set; }
        public string VerifyModeStr { get; set; }
    }
}
