/*
 * Writes log entries into one file per day, in a Log folder beside the program.
 */
using System;
using System.IO;

namespace Utils
{
    public static class Log
    {
        /// <summary>
        /// Appends one time-stamped entry to Log\yyyy-MM-dd.log beside the program.
        /// </summary>
        public static void WriteLogs(string content)
        {
            string path = AppDomain.CurrentDomain.BaseDirectory + "\\Log";
            if (!Directory.Exists(path))
                Directory.CreateDirectory(path);
            // AppendAllText creates the day's file on its first entry and appends after that.
            File.AppendAllText(path + "\\" + DateTime.Now.ToString("yyyy-MM-dd") + ".log",
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + content + Environment.NewLine);
        }
    }
}
