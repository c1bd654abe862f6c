using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Model;

namespace Dal
{
    /// <summary>
    /// Program-wide state (connection and server records, run flags) and the helpers the Dal and
    /// the programs share; T11 holds the value conversions and SQL text helpers.
    /// </summary>
    public static class CommonClass
    {
        public static ConnectionRecord gConnRec;
        public static ServerManager serverRec;
        public static bool Registerd;
        public static bool StandAloneADMS;
        public static bool EnableTimeAcOnlySync;
        public static bool DisableUserPhoto;
        public static bool DBEBUGMode;
        /// <summary>The Jet password of PushDB\Server.mdb, the one checkServerDBExist creates it with.</summary>
        public static string AccessPassword = "SERVER_DB_PASSWORD_PLACEHOLDER";

        public static string ExeFolder
        {
            get
            {
                Assembly entry = Assembly.GetEntryAssembly();
                return entry != null ? Path.GetDirectoryName(entry.Location) : AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/');
            }
        }

        /// <summary>
        /// Loads the run settings from the ini files beside the exe: the server mode
        /// (PushGrndingDBserverList.ini), the push server address and options (PushGrServerInfo.ini)
        /// and the client database type (T11.Defaultinipath).
        /// </summary>
        public static void RefreshSystmIniData()
        {
            string dir = ExeFolder;
            gConnRec.outFiles = new List<OutFilesRec>();
            gConnRec.ParentFolder = dir;
            serverRec.IsStanaloneServer = IniFileHelper.ReadValue("Server", "IsStanaloneServer", dir + "\\PushGrndingDBserverList.ini", "0") == "0";
            string info = dir + "\\PushGrServerInfo.ini";
            gConnRec.IP_Address = IniFileHelper.ReadValue("RunMode", "serverIP", info, "");
            gConnRec.TCP_Port = IniFileHelper.ReadValue("RunMode", "serverport", info, "");
            EnableTimeAcOnlySync = IniFileHelper.ReadValue("RunMode", "EnableTimeAcOnlySync", info, "0") != "0";
            DBEBUGMode = IniFileHelper.ReadValue("RunMode", "chDebug", info, "0") != "0";
            gConnRec.ISAccess = T11.AsIntegerF(IniFileHelper.ReadValue("DBconnection", "IsSQL", T11.Defaultinipath, "0")) == 0;
        }

        /// <summary>
        /// "(f1,f2,..) values (v1,v2,..)" for an insert; the values go in as given (already quoted).
        /// bracketNames writes each field name as [name].
        /// </summary>
        public static string FillSQLStatement(IList<string> fields, IList<string> values, bool bracketNames)
        {
            StringBuilder names = new StringBuilder();
            StringBuilder vals = new StringBuilder();
            for (int i = 0; i < fields.Count; i++)
            {
                if (i > 0)
                {
                    names.Append(",");
                    vals.Append(",");
                }
                names.Append(bracketNames ? "[" + fields[i] + "]" : fields[i]);
                vals.Append(values[i]);
            }
            return "(" + names + ") values (" + vals + ")";
        }

        /// <summary>
        /// The statement with each @name replaced by its parameter's value as text; the names
        /// match case-insensitively and the values are written as given (already quoted).
        /// </summary>
        public static string GetSQLFromSQLlite(string sql, SQLiteParameter[] parameters)
        {
            Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (SQLiteParameter p in parameters)
                values[p.ParameterName.TrimStart('@')] = p.Value;
            return Regex.Replace(sql, @"@(\w+)", m =>
            {
                object v;
                return values.TryGetValue(m.Groups[1].Value, out v) ? T11.AsstringF(v) : m.Value;
            });
        }

        /// <summary>Fills the list with "key:name" items from the query on the database.</summary>
        public static void listDataFill(string dbname, ref CheckedListBox list, string sql, string keyField, string nameField, string nameField2, bool keepItems)
        {
            if (!keepItems)
                list.Items.Clear();
            DataTable dt = SqliteHelper2.OpenRecordSet(dbname, sql);
            if (dt == null)
                return;
            foreach (DataRow row in dt.Rows)
                list.Items.Add(T11.AsstringF(row[keyField]) + ":" + T11.AsstringF(row[nameField]));
        }

        /// <summary>The keys (text before ':') of the checked items, or of all items, joined by sep.</summary>
        public static string listDataTostr(CheckedListBox list, string sep, bool checkedOnly)
        {
            List<string> keys = new List<string>();
            IEnumerable items = checkedOnly ? (IEnumerable)list.CheckedItems : list.Items;
            foreach (object item in items)
                keys.Add(item.ToString().Split(':')[0]);
            return string.Join(sep, keys);
        }

        /// <summary>
        /// Fills the combo with the configured databases (the local one, "", first; company databases,
        /// DBID > 0, only in server mode, as client mode writes them all to the client database) and
        /// selects selectedDB, else the last selected one, else the first.
        /// </summary>
        public static void listDataFillDatabase(string dbname, ref ComboBox cmb, bool clear, string selectedDB = "")
        {
            if (clear)
                cmb.Items.Clear();
            cmb.Items.Add("");
            foreach (DBData db in SqliteHelper2.fillServerDBlistData())
                if (!string.IsNullOrEmpty(db.DBName) && !cmb.Items.Contains(db.DBName) && (db.DBID <= 0 || gConnRec.Iservermode))
                    cmb.Items.Add(db.DBName);
            if (selectedDB == "")
                selectedDB = SqliteHelper2.GetDefaultDBSelectedName();
            int at = cmb.Items.IndexOf(selectedDB);
            cmb.SelectedIndex = at >= 0 ? at : 0;
        }

        public static string GetlistDatabaseName(ComboBox cmb)
        {
            return cmb.Text.Trim();
        }

        public static string GetDefaultDatabaseName()
        {
            return SqliteHelper2.GetDefaultDBSelectedName();
        }

        /// <summary>Fills the combo with the database's devices as "DevName|DevSN".</summary>
        public static void FillAllDevSNToCmbo(string dbname, ref ComboBox cmb)
        {
            cmb.Items.Clear();
            foreach (DeviceModel device in DeviceDal.GetAllList(dbname))
                cmb.Items.Add(device.DevName + "|" + device.DevSN);
        }

        /// <summary>The serial of a "DevName|DevSN" combo text; text without '|' is the serial itself.</summary>
        public static string GetDevSNCombo(string text)
        {
            int bar = text.IndexOf('|');
            return (bar >= 0 ? text.Substring(bar + 1) : text).Trim();
        }

        /// <summary>Type 1: the day's start, else its end, "yyyy-M-d HH:mm:ss", days from today.</summary>
        public static string GetNowDateStr(int type, int days)
        {
            DateTime day = DateTime.Now.AddDays(days);
            return day.Year + "-" + day.Month + "-" + day.Day + (type == 1 ? " 00:00:00" : " 23:59:59");
        }

        /// <summary>yyyyMMddHHmmss as a number.</summary>
        public static long DateTimeLongInt(DateTime dt)
        {
            return long.Parse(dt.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture));
        }

        public static string DateTimeTostr(DateTime dt)
        {
            return dt.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Splits a punch time into its date as yyyymmdd and time as hhmmss numbers and as
        /// "yyyy-MM-dd" / "HH:mm:ss" texts; returns the full time text.
        /// </summary>
        public static string DecodeDateTimetostri(DateTime dt, ref int dateInt, ref int timeInt, ref string dateStr, ref string timeStr)
        {
            dateInt = T11.DateToInt(dt);
            timeInt = T11.TimeToInts(dt);
            dateStr = dt.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
            timeStr = dt.ToString("HH:mm:ss", CultureInfo.InvariantCulture);
            return DateTimeTostr(dt);
        }

        /// <summary>
        /// The transaction file of the device's database; a device met for the first time gets
        /// one under ParentFolder\SyncTrans, kept in gConnRec.outFiles for the conversion.
        /// </summary>
        public static string GetoutputFileName(string devSN)
        {
            string db = SqliteHelper2.GetCurrentDBName(devSN);
            foreach (OutFilesRec rec in gConnRec.outFiles)
                if (rec.DBName == db)
                    return rec.outPutFileName;
            string folder = gConnRec.ParentFolder + "\\SyncTrans\\";
            Directory.CreateDirectory(folder);
            OutFilesRec added = new OutFilesRec(devSN, db, folder + db + "_" + DateTimeLongInt(DateTime.Now));
            gConnRec.outFiles.Add(added);
            return added.outPutFileName;
        }

        /// <summary>Appends the punch to the transaction file as one comma-separated line.</summary>
        public static void AddToTransLog(string fileName, TPush_record rec)
        {
            File.AppendAllText(fileName, string.Join(",", rec.DeviceID, rec.EnrollNumber, rec.AttTime, rec.Status, rec.VerifyMode, rec.WorkCode) + Environment.NewLine);
        }

        public static bool SureDialog(string text, string caption)
        {
            return MessageBox.Show(text, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        /// <summary>Gives the form the program's look: centred on the screen.</summary>
        public static void SetFormThems(Form form)
        {
            form.StartPosition = FormStartPosition.CenterScreen;
        }

        public static void ConsoleWrite(string text)
        {
            Console.WriteLine(text);
        }

        /// <summary>Statement traces: written to the console, and to the log in debug mode.</summary>
        public static void ConsoleWrite2(string text)
        {
            Console.WriteLine(text);
            if (DBEBUGMode)
                T11.AddToLog(text, 0);
        }

        public static class T11
        {
            public static string ErrorException = "";
            /// <summary>The ini holding [DBconnection] of the client (attendance) database.</summary>
            public static string Defaultinipath = ExeFolder + "\\PushGrndingDB.ini";

            public static int AsIntegerF(object value)
            {
                if (value == null || value is DBNull)
                    return 0;
                if (value is bool)
                    return (bool)value ? 1 : 0;
                try
                {
                    if (value is string)
                    {
                        string s = ((string)value).Trim();
                        int i;
                        if (int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out i))
                            return i;
                        double d;
                        return double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? Convert.ToInt32(d) : 0;
                    }
                    return Convert.ToInt32(value, CultureInfo.InvariantCulture);
                }
                catch (Exception)
                {
                    return 0;
                }
            }

            public static string AsstringF(object value)
            {
                if (value == null || value is DBNull)
                    return "";
                return Convert.ToString(value, CultureInfo.InvariantCulture);
            }

            /// <summary>Booleans as Access and SQL Server store them: true/false, -1/1/0 or their text.</summary>
            public static bool AsBooleanF(object value)
            {
                if (value == null || value is DBNull)
                    return false;
                if (value is bool)
                    return (bool)value;
                bool b;
                if (bool.TryParse(AsstringF(value).Trim(), out b))
                    return b;
                return AsIntegerF(value) != 0;
            }

            public static decimal AscurrencyF(object value)
            {
                if (value == null || value is DBNull)
                    return 0;
                decimal d;
                if (value is string)
                    return decimal.TryParse(((string)value).Trim(), NumberStyles.Number, CultureInfo.InvariantCulture, out d) ? d : 0;
                try
                {
                    return Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                }
                catch (Exception)
                {
                    return 0;
                }
            }

            public static string IntAsStrF(object value)
            {
                return AsIntegerF(value).ToString(CultureInfo.InvariantCulture);
            }

            public static string currAsStrF(object value)
            {
                return AscurrencyF(value).ToString(CultureInfo.InvariantCulture);
            }

            public static string IntToStr(int value)
            {
                return value.ToString(CultureInfo.InvariantCulture);
            }

            /// <summary>The value zero-padded to width digits.</summary>
            public static string Int2Str(int value, int width)
            {
                return value.ToString(CultureInfo.InvariantCulture).PadLeft(width, '0');
            }

            /// <summary>A SQL string literal: quoted, with inner quotes doubled.</summary>
            public static string QuotedStr(string value)
            {
                return "'" + (value ?? "").Replace("'", "''") + "'";
            }

            public static string IIf(bool condition, string whenTrue, string whenFalse)
            {
                return condition ? whenTrue : whenFalse;
            }

            /// <summary>The text of the language in use: the Arabic one when the UI runs right to left.</summary>
            public static string BiStr(string english, string arabic)
            {
                return CultureInfo.CurrentUICulture.TextInfo.IsRightToLeft ? arabic : english;
            }

            /// <summary>
            /// Cuts the text up to the first delim off source and returns it; without delim the
            /// whole text is returned and source is left empty.
            /// </summary>
            public static string GetToken(ref string source, string delim)
            {
                int at = source.IndexOf(delim, StringComparison.Ordinal);
                string token;
                if (at < 0)
                {
                    token = source;
                    source = "";
                }
                else
                {
                    token = source.Substring(0, at);
                    source = source.Substring(at + delim.Length);
                }
                return token;
            }

            /// <summary>The column name of a select-list field: "t.[Name] as N" gives "N", "t.[Name]" gives "Name".</summary>
            public static string GetFiedName(string field)
            {
                string name = field.Trim();
                Match alias = Regex.Match(name, @"\s+as\s+(.+)$", RegexOptions.IgnoreCase);
                if (alias.Success)
                    name = alias.Groups[1].Value;
                int dot = name.LastIndexOf('.');
                if (dot >= 0)
                    name = name.Substring(dot + 1);
                return name.Trim().Trim('[', ']');
            }

            /// <summary>yyyymmdd as a number.</summary>
            public static int DateToInt(DateTime dt)
            {
                return dt.Year * 10000 + dt.Month * 100 + dt.Day;
            }

            /// <summary>hhmmss as a number.</summary>
            public static int TimeToInts(DateTime dt)
            {
                return dt.Hour * 10000 + dt.Minute * 100 + dt.Second;
            }

            /// <summary>Appends a time-stamped line to Log.txt beside the exe; logType 0 is an error.</summary>
            public static void AddToLog(string text, int logType)
            {
                try
                {
                    File.AppendAllText(ExeFolder + "\\Log.txt", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + (logType == 0 ? " error: " : " ") + text + Environment.NewLine);
                }
                catch (Exception) { }
            }

            /// <summary>The OLE DB connection string of the client database named in Defaultinipath.</summary>
            public static string GetConnectionString()
            {
                string dbName = "";
                return SqliteHelper2.GetConnectionStringFromDefaultINI(ref dbName);
            }

            /// <summary>Runs the statement on the connection; false (logged) when it fails.</summary>
            public static bool Excute_SQLOLE(OleDbConnection conn, string sql)
            {
                return SqliteHelper2.Excute_SQLOLE("", conn, sql);
            }

            private const string EncodedMark = "~";

            /// <summary>
            /// Stored settings are kept in a plain reversible form: "~" followed by the UTF-8
            /// bytes in base 64, each character rotated.
            /// </summary>
            public static string EncryptStr(string text)
            {
                if (string.IsNullOrEmpty(text))
                    return "";
                return EncodedMark + Rotate(Convert.ToBase64String(Encoding.UTF8.GetBytes(text)), 13);
            }

            /// <summary>Reverses EncryptStr; text not in that form (a plain value) comes back as it is.</summary>
            public static string DecryptStr(string text)
            {
                if (string.IsNullOrEmpty(text) || !text.StartsWith(EncodedMark))
                    return text;
                return Encoding.UTF8.GetString(Convert.FromBase64String(Rotate(text.Substring(EncodedMark.Length), 13)));
            }

            private static string Rotate(string text, int by)
            {
                StringBuilder sb = new StringBuilder(text.Length);
                foreach (char c in text)
                {
                    if (c >= 'a' && c <= 'z')
                        sb.Append((char)('a' + (c - 'a' + by) % 26));
                    else if (c >= 'A' && c <= 'Z')
                        sb.Append((char)('A' + (c - 'A' + by) % 26));
                    else
                        sb.Append(c);
                }
                return sb.ToString();
            }
        }
    }

    /// <summary>The T11 conversions as extension methods, for the Dal files that call them that way.</summary>
    public static class T11Extensions
    {
        public static string QuotedStr(this string value)
        {
            return CommonClass.T11.QuotedStr(value);
        }

        public static int AsIntegerF(this object value)
        {
            return CommonClass.T11.AsIntegerF(value);
        }

        public static string AsstringF(this object value)
        {
            return CommonClass.T11.AsstringF(value);
        }

        public static string IntAsStrF(this object value)
        {
            return CommonClass.T11.IntAsStrF(value);
        }
    }
}
