/*
 * Exercises the INI helpers on a throwaway file in the temp folder, which Dispose deletes, and the
 * client connection lookup that reads the default INI. The first test writes through IniFileHelper
 * and reads back through both IniFileHelper.ReadValue and Ini.Read. The second points
 * T11.Defaultinipath at the temp file and restores it, along with gConnRec.ISAccess, in finally,
 * because both are shared static state.
 */
using System;
using System.IO;
using Xunit;
using T11 = Dal.CommonClass.T11;

namespace Dal.Tests
{
    public class IniTests : IDisposable
    {
        /// <summary>
        /// The GUID in the name gives every test its own file, since xunit builds a new instance
        /// for each test.
        /// </summary>
        private readonly string path = Path.Combine(Path.GetTempPath(), "dal" + Guid.NewGuid().ToString("N") + ".ini");

        public void Dispose()
        {
            File.Delete(path);
        }

        [Fact]
        public void ValuesWrittenAreReadBackBySectionAndKey()
        {
            // Before any write the file does not exist, so the supplied default comes back.
            Assert.Equal("8085", IniFileHelper.ReadValue("RunMode", "serverport", path, "8085"));
            IniFileHelper.WriteValue("RunMode", "serverport", "8081", path);
            IniFileHelper.WriteValue("Server", "IsStanaloneServer", "1", path);
            IniFileHelper.WriteValue("RunMode", "timer", "5", path);
            // Section and key match without regard to case. This write replaces serverport instead
            // of adding a second entry, and the original spellings stay, as the file check below
            // shows.
            IniFileHelper.WriteValue("runmode", "SERVERPORT", "9000", path);

            Assert.Equal("9000", IniFileHelper.ReadValue("RunMode", "serverport", path, "0"));
            Assert.Equal("5", new Ini(path).Read("RunMode", "timer"));
            Assert.Equal("1", IniFileHelper.ReadValue("Server", "IsStanaloneServer", path, "0"));
            // A key is found only in its own section: timer exists under RunMode, not under
            // Server.
            Assert.Equal("0", IniFileHelper.ReadValue("Server", "timer", path, "0"));
            Assert.Equal("", new Ini(path).Read("Missing", "key"));
            // Entries are grouped under their section in the order they were first written, with
            // no spaces around '='.
            Assert.Equal(new[] { "[RunMode]", "serverport=9000", "timer=5", "[Server]", "IsStanaloneServer=1" }, File.ReadAllLines(path));
        }

        [Fact]
        public void ClientConnectionComesDecryptedFromTheDefaultIni()
        {
            string oldIni = T11.Defaultinipath;
            bool oldAccess = CommonClass.gConnRec.ISAccess;
            try
            {
                T11.Defaultinipath = path;
                CommonClass.gConnRec.ISAccess = false;
                // The file has a ';' comment line and spaces around '=', and the connection string
                // is stored encrypted, as in a client's INI.
                File.WriteAllLines(path, new[] { "; client database", "[DBconnection]", "DBName = TimeDB.mdf", "strConn=" + T11.EncryptStr("Data Source=srv;initial catalog=TimeDB;") });

                string dbName = "";
                Assert.Equal("Data Source=srv;initial catalog=TimeDB;", SqliteHelper2.GetConnectionStringFromDefaultINI(ref dbName));
                // The ref parameter receives the database name, here TimeDB.
                Assert.Equal("TimeDB", dbName);
            }
            finally
            {
                T11.Defaultinipath = oldIni;
                CommonClass.gConnRec.ISAccess = oldAccess;
            }
        }
    }
}
