using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ConfigManager;
using Dal;
using Xunit;

// The screens share the language document and the Dal's static state: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Access.Tests
{
    // build.sh runs the xunit console from the test's own folder, so the files the program keeps
    // beside its executable (ini, AppSite.Xml, Languages\) are this folder's.
    public class RegistrationTests
    {
        [Fact]
        public void StoredActivationAndEnteredKeyAreRefusedAndTheCopyStaysUnregistered()
        {
            File.WriteAllText(Path.Combine(CommonClass.ExeFolder, "PushGrServerInfo.ini"),
                "[Register]\r\nActive=1\r\nDays=30\r\nRegUrl=http://127.0.0.1:9/reg\r\n");
            using (Dialog.FormRegister f = new Dialog.FormRegister())
            {
                // As Program does: the stored activation first, then the dialog.
                bool active = false;
                int days = 0;
                string regUrl = "";
                f.LoadRegINIData(ref active, ref days, ref regUrl);
                Assert.True(active);
                Assert.False(f.CheckRegistration(active, days, regUrl, 0, 0));

                f.Show();
                f.Controls["txtKey"].Text = "A1B2-C3D4-E5F6-G7H8";
                ((Button)f.Controls["btnRegister"]).PerformClick();
                Assert.False(CommonClass.Registerd);
                Assert.True(f.Visible);
                Assert.Contains("not registered", f.Controls["lblMessage"].Text);
            }
        }
    }

    public class TimeZoneScreenTests
    {
        [Fact]
        public void FormMainShowsTheTimeZoneScreenWithTheLanguageFilesLabels()
        {
            File.WriteAllText(Path.Combine(CommonClass.ExeFolder, "AppSite.Xml"),
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><root><add name=\"Language\" value=\"de-DE\"/></root>");
            Directory.CreateDirectory(Path.Combine(CommonClass.ExeFolder, "Languages"));
            File.WriteAllText(Path.Combine(CommonClass.ExeFolder, "Languages", "language_de-DE.xml"),
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><Resource LanType='Deutsch (Deutschland)'><VerXml><data value=\"1.0.0.0\"/></VerXml>" +
                "<Form><Name>UCTimeZone</Name><Controls><Control name=\"label_Name\" text=\"Zeitzone:\"/><Control name=\"btn_Save\" text=\"Speichern\"/>" +
                "<Control name=\"col_Date\" text=\"Datum\"/></Controls></Form></Resource>");
            new AppSite();
            // The database catalogue (DBList) lives in Jet's PushDB\Server.mdb, which Mono cannot
            // open: the test gives it one SQL Server company database on the stand-in build.sh starts, selected as the last one used.
            SqliteHelper2.CashedDBList.Clear();
            SqliteHelper2.CashedDBList.Add(new DBData { DBID = 1, DBName = "Demo", dbtype = DBConnType.SQLServer, ISSQLServerAuthentication = true,
                SQL_ServerName = "127.0.0.1," + (Environment.GetEnvironmentVariable("SQLSERVER_PORT") ?? "14330"), SQL_DBNAme = "Demo", SQL_UserID = "sa", SQL_Password = "Standin.1" });
            File.WriteAllText(Path.Combine(CommonClass.ExeFolder, "PushGrServerInfo.ini"), "[RunMode]\r\nLastSeletedDB=1:Demo:\r\n");
            // Program's language step after the licence check: the language named in AppSite.Xml.
            typeof(FormMain).Assembly.GetType("Access.Program").GetMethod("LoadLanguage").Invoke(null, null);

            using (FormMain f = new FormMain())
            {
                f.Show();
                UCTimeZone uc = f.Controls.OfType<UCTimeZone>().Single();
                Assert.True(uc.Visible);
                Assert.Equal("Demo", uc.Controls.Find("cmb_DBID", true)[0].Text);
                Assert.Equal("Zeitzone:", uc.Controls.Find("label_Name", true)[0].Text);
                Assert.Equal("Speichern", uc.Controls.Find("btn_Save", true)[0].Text);
                Assert.Equal("Datum", ((DataGridView)uc.Controls.Find("dgvTimeZone", true)[0]).Columns["col_Date"].HeaderText);
            }
        }

        [Fact]
        public void TimeValidationRejectsBadPairsAndAcceptsGoodOnes()
        {
            using (UCTimeZone uc = new UCTimeZone())
            using (MessageBoxes boxes = new MessageBoxes())
            {
                MethodInfo compare = typeof(UCTimeZone).GetMethod("compareValues", BindingFlags.Instance | BindingFlags.NonPublic);
                Func<string, string, bool> valid = (s, e) => (bool)compare.Invoke(uc, new object[] { s, e });

                Assert.True(valid("08:30", "17:00"));
                Assert.True(valid("00:00", "00:00"));
                Assert.True(valid("20:00", "24:00"));
                Assert.Empty(boxes.Texts);

                Assert.False(valid("17:00", "08:30"));
                Assert.False(valid("08:30", "08:30"));
                Assert.False(valid("0830", "17:00"));
                Assert.Empty(boxes.Texts);

                Assert.False(valid("25:00", "26:00"));
                Assert.False(valid("08:60", "17:00"));
                Assert.False(valid("20:00", "24:01"));
                Assert.Equal(new[] { "Hours should not exceed 24:00", "Minutes should not exceed 59", "Hours should not exceed 24:00" }, boxes.Texts);
            }
        }
    }
}
