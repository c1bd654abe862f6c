/*
 * Tests the SQLite local store that SqliteHelper2 opens by a database key. Each test gets a fresh
 * temp folder as its working directory with full mode on, so the store file for key "t" is
 * pushdbt.db in that folder. Dispose restores the folder and the mode, clears the connection pools
 * so the file is released, and removes the folder. Column runs a query through
 * SqliteHelper2.ExecuteReader and collects the first column as text. The tests use it to check the
 * tables openDataBase creates, how an old Device table is upgraded, and whether rows survive a
 * reopen depending on Iservermode.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using Xunit;

namespace Dal.Tests
{
    /// <summary>
    /// The local store, opened in a temporary working folder. In full mode its file,
    /// pushdb&lt;db&gt;.db, follows the working folder (outside it the path is fixed at first use).
    /// </summary>
    public class SqliteStoreTests : IDisposable
    {
        /// <summary>
        /// The working directory is saved so that Dispose can put it back, because other tests
        /// resolve files relative to it.
        /// </summary>
        private readonly string oldDir = Environment.CurrentDirectory;
        private readonly string dir = Path.Combine(Path.GetTempPath(), "dal" + Guid.NewGuid().ToString("N"));

        public SqliteStoreTests()
        {
            Directory.CreateDirectory(dir);
            Environment.CurrentDirectory = dir;
            CommonClass.gConnRec.fullmode = true;
        }

        public void Dispose()
        {
            Environment.CurrentDirectory = oldDir;
            CommonClass.gConnRec.fullmode = false;
            // Pooled SQLite connections can keep the file open; clearing them lets the folder be
            // deleted. A failed delete is ignored and only leaves a temp folder behind.
            SQLiteConnection.ClearAllPools();
            try { Directory.Delete(dir, true); } catch (IOException) { }
        }

        private static List<string> Column(string sql)
        {
            List<string> values = new List<string>();
            using (SQLiteDataReader reader = SqliteHelper2.ExecuteReader("t", sql))
                while (reader.Read())
                    values.Add(reader.GetValue(0).ToString());
            return values;
        }

        [Fact]
        public void OpenDataBaseCreatesTheStoreAndItsTables()
        {
            CommonClass.gConnRec.Iservermode = true;
            SqliteHelper2.openDataBase("t").Close();

            // The key "t" yields pushdbt.db in the working folder.
            Assert.True(File.Exists(Path.Combine(dir, "pushdbt.db")));
            List<string> tables = Column("select name from sqlite_master where type='table'");
            foreach (string table in new[] { "AttLog", "Face", "FPVer10", "FPVer9", "SMS", "Workcode", "BIODATA", "Device", "DeviceCmds", "OpLog", "TimeZone", "UserInfo" })
                Assert.Contains(table, tables);
        }

        [Fact]
        public void OpeningAStoreWhoseDeviceTableIsOldAddsTheColumnsItLacks()
        {
            CommonClass.gConnRec.Iservermode = true;
            // Builds a store whose Device table has only two columns, before openDataBase has ever
            // run on it.
            using (SQLiteConnection old = new SQLiteConnection(SqliteHelper2.ConnString("t")))
            {
                old.Open();
                new SQLiteCommand("create table Device (ID integer primary key, DevSN varchar(50))", old).ExecuteNonQuery();
            }
            SqliteHelper2.openDataBase("t").Close();
            // The second open meets a Device table that already has the added columns and must not
            // fail on them.
            SqliteHelper2.openDataBase("t").Close();
            Assert.Contains("UserPicURLFunOn", Column("select name from pragma_table_info('Device')"));
        }

        [Fact]
        public void RowsWrittenAreReadBackAndKeptOnlyInServerMode()
        {
            CommonClass.gConnRec.Iservermode = true;
            SqliteHelper2.openDataBase("t").Close();
            Assert.Equal(1, SqliteHelper2.ExecuteNonQuery("t", "insert into Workcode (workcode, workname) values ('7', 'Visit')"));
            Assert.Equal(new[] { "Visit" }, Column("select workname from Workcode where workcode='7'"));

            // Reopening in server mode keeps the row, so exactly one remains.
            SqliteHelper2.openDataBase("t").Close();
            Assert.Single(Column("select workname from Workcode"));

            // Outside server mode every open starts from an empty store.
            CommonClass.gConnRec.Iservermode = false;
            SqliteHelper2.openDataBase("t").Close();
            Assert.Empty(Column("select workname from Workcode"));
        }
    }
}
