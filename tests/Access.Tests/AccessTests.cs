/*
 * Drives the Windows Forms screens in-process with xunit. It covers the registration dialog,
 * tested against a stored activation and a typed key, and the main form's time zone screen with
 * labels from a language file. It also covers saving, editing and deleting time zones through
 * button clicks, and the screen's private time check. Each test writes the files it needs into
 * CommonClass.ExeFolder before creating a form, since the program reads them from there.
 * StartBehindTheCheck empties SqliteHelper2's cached database list and removes the PushDB folder
 * before rereading the ini data and checking the server database, so no database from an earlier
 * test is reused.
 */
using System;
using System.Data;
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
        /// <summary>
        /// The ini says Active=1, so LoadRegINIData must report the copy as active.
        /// CheckRegistration must still return false. A key typed into the dialog must leave
        /// CommonClass.Registerd false, keep the dialog open and show a message containing "not
        /// registered".
        /// </summary>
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
                // Controls are found by their names (txtKey, btnRegister, lblMessage), so renaming
                // any of them in the dialog breaks this test.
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
            // The instance is dropped at once, so only what its constructor does counts, and it
            // must run after AppSite.Xml is written.
            new AppSite();
            StartBehindTheCheck();
            // Program's language step after the licence check: the language named in AppSite.Xml.
            typeof(FormMain).Assembly.GetType("Access.Program").GetMethod("LoadLanguage").Invoke(null, null);

            using (FormMain f = new FormMain())
            {
                f.Show();
                // Single() throws when FormMain's direct controls hold no UCTimeZone or more than
                // one.
                UCTimeZone uc = f.Controls.OfType<UCTimeZone>().Single();
                Assert.True(uc.Visible);
                Assert.Equal("", uc.Controls.Find("cmb_DBID", true)[0].Text);
                Assert.Equal("Zeitzone:", uc.Controls.Find("label_Name", true)[0].Text);
                Assert.Equal("Speichern", uc.Controls.Find("btn_Save", true)[0].Text);
                // The header is looked up by the column name col_Date, the same name the language
                // file gives its Control entry.
                Assert.Equal("Datum", ((DataGridView)uc.Controls.Find("dgvTimeZone", true)[0]).Columns["col_Date"].HeaderText);
            }
        }

        /// <summary>As Program goes on after a successful licence check, in a folder that holds no database yet.</summary>
        static void StartBehindTheCheck()
        {
            SqliteHelper2.CachedDBList.Clear();
            if (Directory.Exists("PushDB"))
                Directory.Delete("PushDB", true);
            CommonClass.RefreshSystmIniData();
            SqliteHelper2.checkServerDBExist();
        }

        [Fact]
        public void TimeZonesAreSavedEditedAndDeletedInTheStandaloneDatabase()
        {
            StartBehindTheCheck();
            using (MessageBoxes boxes = new MessageBoxes(DialogResult.Yes))
            using (FormMain f = new FormMain())
            {
                f.Show();
                UCTimeZone uc = f.Controls.OfType<UCTimeZone>().Single();
                ComboBox names = (ComboBox)uc.Controls.Find("cb_Name", true)[0];
                // dt_time is private and read by reflection, so renaming the field breaks the
                // test. In its first row, the loop below puts the start (08:00) in column 1 and
                // the end (17:00) in column 2.
                DataTable times = (DataTable)typeof(UCTimeZone).GetField("dt_time", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(uc);
                Func<string[]> listed = () => names.Items.Cast<DataRowView>().Select(r => r["name"].ToString()).ToArray();
                Action<string> press = button => ((Button)uc.Controls.Find(button, true)[0]).PerformClick();
                // Nothing has been saved yet, so "24-Hour Accessible" ending at 23:59 can only
                // come from the database StartBehindTheCheck left in place.
                press("btnRefresh");
                Assert.Equal("24-Hour Accessible", names.Text);
                Assert.Equal("23:59", times.Rows[0][2]);

                foreach (string name in new[] { "Day", "Night" })
                {
                    // Each pass starts a new entry, fills the first row and names it before
                    // saving, so "Day" and then "Night" are listed after the entry already there.
                    press("btn_New");
                    times.Rows[0][1] = "08:00";
                    times.Rows[0][2] = "17:00";
                    names.Text = name;
                    press("btn_Save");
                }
                Assert.Equal(new[] { "24-Hour Accessible", "Day", "Night" }, listed());
                // Selecting reloads the row times, so the 17:00 read next proves what was saved
                // for "Day".
                names.SelectedIndex = listed().ToList().IndexOf("Day");
                Assert.Equal("17:00", times.Rows[0][2]);
                times.Rows[0][2] = "18:00";
                press("btn_Save");
                names.SelectedIndex = listed().ToList().IndexOf("Night");
                // The delete asks for confirmation, and the expected texts show that question
                // followed by "Operate success!", the Yes given to MessageBoxes answering it.
                press("btn_Delete");

                Assert.Equal(new[] { "24-Hour Accessible", "Day" }, listed());
                names.SelectedIndex = listed().ToList().IndexOf("Day");
                Assert.Equal("18:00", times.Rows[0][2]);
                // The standalone database "" is PushDB\Server.mdb, the database named "Server".
                // The edited "Day" keeps its ID 2.
                Assert.Equal(new[] { "1 24-Hour Accessible", "2 Day" }, SqliteHelper2.OpenRecordSet("Server", "select id, name from TimeZone order by id").Rows.Cast<DataRow>().Select(r => r[0] + " " + r[1]));
                // The three "Success!" texts are the two new saves and the edit of "Day", in that
                // order.
                Assert.Equal(new[] { "Success!", "Success!", "Success!", "Do you want to delete this time slot?", "Operate success!" }, boxes.Texts);
            }
        }

        [Fact]
        public void TimeValidationRejectsBadPairsAndAcceptsGoodOnes()
        {
            using (UCTimeZone uc = new UCTimeZone())
            using (MessageBoxes boxes = new MessageBoxes())
            {
                // compareValues is private and found by name. For some failures it shows messages
                // of its own, which boxes collects.
                MethodInfo compare = typeof(UCTimeZone).GetMethod("compareValues", BindingFlags.Instance | BindingFlags.NonPublic);
                Func<string, string, bool> valid = (s, e) => (bool)compare.Invoke(uc, new object[] { s, e });

                Assert.True(valid("08:30", "17:00"));
                Assert.True(valid("00:00", "00:00"));
                Assert.True(valid("20:00", "24:00"));
                Assert.Empty(boxes.Texts);

                // These fail without any message: a reversed pair, an equal pair (only 00:00 to
                // 00:00 passes above) and a time without a colon.
                Assert.False(valid("17:00", "08:30"));
                Assert.False(valid("08:30", "08:30"));
                Assert.False(valid("0830", "17:00"));
                Assert.Empty(boxes.Texts);

                // 25:00 gives the hours message and 08:60 the minutes message. 24:00 is accepted
                // as an end above, but 24:01 gives the hours message again.
                Assert.False(valid("25:00", "26:00"));
                Assert.False(valid("08:60", "17:00"));
                Assert.False(valid("20:00", "24:01"));
                Assert.Equal(new[] { "Hours should not exceed 24:00", "Minutes should not exceed 59", "Hours should not exceed 24:00" }, boxes.Texts);
            }
        }
    }
}
