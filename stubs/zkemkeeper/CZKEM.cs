// Stands in for zkemkeeper.CZKEM, the COM class of the ZKTeco clock SDK. There is no clock and no COM
// here: a connect reaches the clock when the appSettings key "zkemkeeper.LogFile" names an existing
// file, which is the clock's attendance log, one punch a line:
//   badge,yyyy-MM-dd HH:mm[:ss],in/out mode,verify mode[,work code]
// The clock keeps its access-control state (time zones, user groups, user and group time zones,
// unlock groups) for as long as the application runs, one clock per connection address.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;

namespace zkemkeeper
{
    public class CZKEM
    {
        private class Device
        {
            public readonly Dictionary<int, string> TimeZones = new Dictionary<int, string>();
            public readonly Dictionary<int, int> UserGroups = new Dictionary<int, int>();
            public readonly Dictionary<int, string> UserTZs = new Dictionary<int, string>();
            public readonly Dictionary<int, string> GroupTZs = new Dictionary<int, string>();
            public string UnlockGroups;
        }

        private class Punch
        {
            public string Badge;
            public DateTime Time;
            public int InOutMode, VerifyMode, WorkCode;
        }

        private static readonly Dictionary<string, Device> Devices = new Dictionary<string, Device>();

        private Device device;
        private string logFile;
        private Queue<Punch> logBuffer = new Queue<Punch>();

        public int CommPort { get; set; }

        // The stand-in clock asks for no password.
        public bool SetCommPassword(int commKey)
        {
            return true;
        }

        public bool Connect_Net(string ipAdd, int port)
        {
            return Connect("net:" + ipAdd + ":" + port);
        }

        public bool Connect_Com(int comPort, int machineNumber, int baudRate)
        {
            // baudRate is unused and left out of the address, where the SDK opens the serial line
            // at that rate. Connects that differ only in it reach the same clock here.
            return Connect("com:" + comPort + ":" + machineNumber);
        }

        public bool Connect_Modem(int comPort, int machineNumber, int baudRate, string telephone)
        {
            return Connect("modem:" + telephone + ":" + machineNumber);
        }

        public void Disconnect()
        {
            device = null;
            logBuffer.Clear();
        }

        public bool IsTFTMachine(int machineNumber)
        {
            // The stand-in keeps badges as strings, as the TFT models do.
            return device != null;
        }

        public bool GetDeviceStatus(int machineNumber, int status, ref int value)
        {
            // Status 6 is the number of attendance records.
            if (device == null || status != 6)
                return false;
            // Any status code other than 6 gives false here, where the SDK also answers its other
            // codes, such as the user count.
            value = ReadLog().Count;
            return true;
        }

        public bool ReadGeneralLogData(int machineNumber)
        {
            if (device == null)
                return false;
            logBuffer = new Queue<Punch>(ReadLog());
            return logBuffer.Count > 0;
        }

        public bool ReadAllGLogData(int machineNumber)
        {
            return ReadGeneralLogData(machineNumber);
        }

        public bool SSR_GetGeneralLogData(int machineNumber, ref string enrollNumber, ref int verifyMode, ref int inOutMode,
            ref int year, ref int month, ref int day, ref int hour, ref int minute, ref int second, ref int workCode)
        {
            if (logBuffer.Count == 0)
                return false;
            Punch p = logBuffer.Dequeue();
            enrollNumber = p.Badge;
            verifyMode = p.VerifyMode;
            inOutMode = p.InOutMode;
            year = p.Time.Year;
            month = p.Time.Month;
            day = p.Time.Day;
            hour = p.Time.Hour;
            minute = p.Time.Minute;
            second = p.Time.Second;
            workCode = p.WorkCode;
            return true;
        }

        public bool GetGeneralLogData(int machineNumber, ref int tMachineNumber, ref int enrollNumber, ref int eMachineNumber,
            ref int verifyMode, ref int inOutMode, ref int year, ref int month, ref int day, ref int hour, ref int minute)
        {
            string badge = "";
            int second = 0, workCode = 0;
            int number;
            // Older models hold numeric badges only; a punch with another badge is passed over.
            do
            {
                if (!SSR_GetGeneralLogData(machineNumber, ref badge, ref verifyMode, ref inOutMode, ref year, ref month, ref day, ref hour, ref minute, ref second, ref workCode))
                    return false;
            } while (!int.TryParse(badge, out number));
            tMachineNumber = machineNumber;
            enrollNumber = number;
            eMachineNumber = machineNumber;
            return true;
        }

        public bool ClearGLog(int machineNumber)
        {
            if (device == null)
                return false;
            File.WriteAllText(logFile, "");
            logBuffer.Clear();
            return true;
        }

        public bool SetTZInfo(int machineNumber, int tzIndex, string tz)
        {
            return Set(device?.TimeZones, tzIndex, tz);
        }

        public bool GetTZInfo(int machineNumber, int tzIndex, ref string tz)
        {
            return Get(device?.TimeZones, tzIndex, ref tz);
        }

        public bool SetUserGroup(int machineNumber, int enrollNumber, int groupNumber)
        {
            return Set(device?.UserGroups, enrollNumber, groupNumber);
        }

        public bool GetUserGroup(int machineNumber, int enrollNumber, ref int groupNumber)
        {
            return Get(device?.UserGroups, enrollNumber, ref groupNumber);
        }

        public bool SetUserTZStr(int machineNumber, int enrollNumber, string tzs)
        {
            return Set(device?.UserTZs, enrollNumber, tzs);
        }

        public bool GetUserTZStr(int machineNumber, int enrollNumber, ref string tzs)
        {
            return Get(device?.UserTZs, enrollNumber, ref tzs);
        }

        public bool SetGroupTZStr(int machineNumber, int groupIndex, string tzs)
        {
            return Set(device?.GroupTZs, groupIndex, tzs);
        }

        public bool GetGroupTZStr(int machineNumber, int groupIndex, ref string tzs)
        {
            return Get(device?.GroupTZs, groupIndex, ref tzs);
        }

        public bool SetUnlockGroups(int machineNumber, string groups)
        {
            if (device == null)
                return false;
            lock (device)
                device.UnlockGroups = groups;
            return true;
        }

        public bool GetUnlockGroups(int machineNumber, ref string groups)
        {
            if (device == null || device.UnlockGroups == null)
                return false;
            groups = device.UnlockGroups;
            return true;
        }

        public bool ACUnlock(int machineNumber, int delay)
        {
            // No door opens and delay is ignored. The call only reports whether a connection is
            // held, where the SDK unlocks the door for the given time.
            return device != null;
        }

        private bool Connect(string address)
        {
            Disconnect();
            string file = ConfigurationManager.AppSettings["zkemkeeper.LogFile"];
            if (string.IsNullOrEmpty(file) || !File.Exists(file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file)))
                return false;
            logFile = file;
            lock (Devices)
            {
                if (!Devices.TryGetValue(address, out device))
                    Devices.Add(address, device = new Device());
            }
            return true;
        }

        private List<Punch> ReadLog()
        {
            var punches = new List<Punch>();
            foreach (string line in File.ReadAllLines(logFile))
            {
                string[] f = line.Split(',');
                DateTime time;
                int inOut, verify, workCode = 0;
                if (f.Length < 4 || line.StartsWith("#")
                    || !DateTime.TryParseExact(f[1].Trim(), new[] { "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out time)
                    || !int.TryParse(f[2], out inOut) || !int.TryParse(f[3], out verify)
                    || (f.Length > 4 && !int.TryParse(f[4], out workCode)))
                    continue;
                punches.Add(new Punch { Badge = f[0].Trim(), Time = time, InOutMode = inOut, VerifyMode = verify, WorkCode = workCode });
            }
            return punches;
        }

        private bool Set<T>(Dictionary<int, T> table, int key, T value)
        {
            if (table == null)
                return false;
            lock (table)
                table[key] = value;
            return true;
        }

        private bool Get<T>(Dictionary<int, T> table, int key, ref T value)
        {
            if (table == null)
                return false;
            lock (table)
                return table.TryGetValue(key, out value);
        }
    }
}
