/*
 * UI-level tests for the SelsaVio WinForms program, run inside the test process. MainFormTests
 * holds helpers that the other classes here and CommPanelTests also use. StartBehindTheCheck
 * resets the working folder and the Dal's static state, and StartServer and Device drive the push
 * server through the real window while pumping messages. Press, Find and PickDatabase operate
 * controls as a user would, using reflection for private handlers that no control exposes. The
 * tests cover startup without registration, tab layout and language switching, a device push
 * stored and shown, server mode with a company database on SQL Server, the comm panel and the
 * photo tab.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Data.SqlClient;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Reflection;
using System.Windows.Forms;
using Dal;
using Model;
using SelsaVio;
using SelsaVio.NewControl;
using Xunit;

// The screens share the Dal's static state and the files in the test folder: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SelsaVio.Tests
{
    // build.sh runs the xunit console from this folder, which holds the program's option.ini and
    // language files, as the program's own folder does.
    public class MainFormTests
    {
        public MainFormTests()
        {
            StartBehindTheCheck();
        }

        /// <summary>
        /// As Program.Main goes on after a successful licence check, in a folder that holds no
        /// database or photo yet (an empty Capture, as the build makes it): the settings, then
        /// the server catalogue PushDB\Server.mdb.
        /// </summary>
        internal static void StartBehindTheCheck()
        {
            // The cached database list is cleared first so that it is built again from this run's
            // files.
            SqliteHelper2.CachedDBList.Clear();
            // PushDB and Capture are removed, and Capture is recreated empty, so every test starts
            // with no database or photo.
            foreach (string dir in new[] { "PushDB", "Capture" })
                if (Directory.Exists(dir))
                    Directory.Delete(dir, true);
            Directory.CreateDirectory("Capture");
            // The settings are read before checkServerDBExist, which creates PushDB\Server.mdb
            // when it is absent, as the tab test confirms.
            CommonClass.RefreshSystmIniData();
            SqliteHelper2.checkServerDBExist();
        }

        /// <summary>Opens the tab's page, as a user does, and presses the button on it.</summary>
        internal static void Press(Control tab, string button)
        {
            // Selecting the page first, then calling DoEvents, makes the button on it visible.
            // Button.PerformClick does nothing for a button that cannot be selected.
            if (tab.Parent is TabPage)
                ((TabControl)tab.Parent.Parent).SelectedTab = (TabPage)tab.Parent;
            Application.DoEvents();
            Find<Button>(tab, button).PerformClick();
        }

        /// <summary>Starts the push server on 127.0.0.1 and a free port, as a user does; its base URL.</summary>
        internal static string StartServer(MainForm f)
        {
            // Port 0 asks the operating system for a free port. The listener is stopped before the
            // program binds that port.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            Find<TextBox>(f, "txtServerPort").Text = ((IPEndPoint)free.LocalEndpoint).Port.ToString();
            free.Stop();
            Find<ComboBox>(f, "cbbServerIP").Text = "127.0.0.1";
            // btnRunServer toggles: pressing it again stops the server, which the finally blocks
            // below rely on.
            Press(f, "btnRunServer");
            return "http://127.0.0.1:" + Find<TextBox>(f, "txtServerPort").Text + "/iclock/";
        }

        /// <summary>Sends a device's request on another thread, keeping the window's messages going.</summary>
        internal static string Device(Func<WebClient, byte[]> request)
        {
            // The request runs on the thread pool while this UI thread keeps pumping messages, so
            // handlers that need the window's thread can run while the request is pending.
            // t.Result rethrows any failure of the request, wrapped in an AggregateException.
            Task<byte[]> t = Task.Run(() => request(new WebClient()));
            while (!t.IsCompleted)
                Application.DoEvents();
            return Encoding.UTF8.GetString(t.Result);
        }

        internal static T Find<T>(Control parent, string name) where T : Control
        {
            // Searches all descendants and takes the first match. A name that is not found makes
            // the index throw IndexOutOfRangeException.
            return (T)parent.Controls.Find(name, true)[0];
        }

        static void Push(MainForm f, string handler, object data)
        {
            // Calls a private one-argument handler of MainForm by name, in place of an event
            // raised by the listener.
            typeof(MainForm).GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(f, new[] { data });
        }

        /// <summary>Clicks the red asterisk beside the tab's database list, which reloads it, and picks db.</summary>
        internal static void PickDatabase(Control tab, string db)
        {
            // label7_Click is private and is invoked with a null sender and null event args.
            tab.GetType().GetMethod("label7_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(tab, new object[] { null, null });
            Find<ComboBox>(tab, "cmb_DBID").SelectedItem = db;
        }

        [Fact]
        public void WithoutTheRegistrationLibraryTheCopyIsUnregisteredAndNoWindowOpens()
        {
            using (MessageBoxes boxes = new MessageBoxes())
            {
                // Program.Main is static and non-public, so it is reached by reflection. Without
                // the registration library it shows one message and returns without opening the
                // main window.
                typeof(MainForm).Assembly.GetType("SelsaVio.Program").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, null);
                Assert.Equal(new[] { "Unregistered copy" }, boxes.Texts);
                Assert.False(CommonClass.Registerd);
                Assert.Empty(Application.OpenForms.OfType<MainForm>());
            }
        }

        [Fact]
        public void MainWindowShowsEveryTabWithItsScreenAndTheLanguageFilesLabels()
        {
            using (MessageBoxes boxes = new MessageBoxes())
            using (MainForm f = new MainForm())
            {
                f.Show();
                Application.DoEvents();
                TabControl tabs = Find<TabControl>(f, "PushOfflineSdkTab");
                // Each page must hold exactly one control, its screen, which is checked by type
                // name; Single fails if a page holds more.
                Assert.Equal(new[] { "DevManageTab", "UserMngTab", "AttlogManageTab", "OpLogMngTab", "AttphotoMngTab", "SMSMngTab", "OpLogDevCMDTab", "OfflineSdkTab" },
                    tabs.TabPages.Cast<TabPage>().Select(p => p.Controls.Cast<Control>().Single().GetType().Name));
                Assert.Equal(new[] { "Device", "User", "Attlog", "OpLog", "Att Photo", "SMSMng", "Dev CMds", "Offline Bio " },
                    tabs.TabPages.Cast<TabPage>().Select(p => p.Text));
                Assert.Equal("English", Find<ComboBox>(f, "cboLanguage").Text);
                Assert.Equal("Start", Find<Button>(f, "btnRunServer").Text);
                Assert.Equal("Get All Users", Find<Button>(f, "btnGetAllUser").Text);
                Assert.StartsWith("Version:", Find<Label>(f, "labVersion").Text);
                Assert.EndsWith("5.0.26", Find<Label>(f, "labVersion").Text);
                Assert.Empty(boxes.Texts);
                Assert.True(File.Exists(Path.Combine("PushDB", "Server.mdb")));
                // The new catalogue already lists two databases, both with negative DBIDs, and has
                // Device and UnkownDevices tables.
                Assert.Equal(new[] { "-3", "-2" }, SqliteHelper2.OpenRecordSet("", "select DBID from DBList order by DBID").Rows.Cast<System.Data.DataRow>().Select(r => r[0].ToString()));
                Assert.NotNull(SqliteHelper2.OpenRecordSet("", "select DevSN, DBID from Device"));
                Assert.NotNull(SqliteHelper2.OpenRecordSet("", "select DevSN from UnkownDevices"));
            }
        }

        [Fact]
        public void ChoosingAnotherLanguageRelabelsTheTabsAndIsRememberedForTheNextStart()
        {
            using (MessageBoxes boxes = new MessageBoxes())
            using (MainForm f = new MainForm())
            {
                f.Show();
                Application.DoEvents();
                ComboBox language = Find<ComboBox>(f, "cboLanguage");
                TabControl tabs = Find<TabControl>(f, "PushOfflineSdkTab");
                try
                {
                    // Selecting the item relabels the window at once and saves the choice to
                    // option.ini under SupportLanguage, curLanguage.
                    language.SelectedItem = "Arabic";
                    Assert.Equal("الأجهزة", tabs.TabPages["tabDevMng"].Text);
                    Assert.Equal("صور الحضور", tabs.TabPages["tabAttPicMng"].Text);
                    Assert.Equal("تشغيل", Find<Button>(f, "btnRunServer").Text);
                    Assert.Equal("كل المستخدمين", Find<Button>(f, "btnGetAllUser").Text);
                    Assert.Equal("Arabic", new Ini(Path.Combine(Directory.GetCurrentDirectory(), "option.ini")).Read("SupportLanguage", "curLanguage"));
                }
                finally
                {
                    // Switching back in finally keeps English for later tests, which expect
                    // English labels and read the same option.ini.
                    language.SelectedItem = "English";
                }
                Assert.Equal("Device", tabs.TabPages["tabDevMng"].Text);
                Assert.Equal("English", new Ini(Path.Combine(Directory.GetCurrentDirectory(), "option.ini")).Read("SupportLanguage", "curLanguage"));
                Assert.Empty(boxes.Texts);
            }
        }

        [Fact]
        public void WhatADevicePushesIsStoredAndTheTabsShowIt()
        {
            using (MessageBoxes boxes = new MessageBoxes())
            using (MainForm f = new MainForm())
            {
                f.Show();
                Application.DoEvents();
                Control photos = Find<Control>(f, "AttphotoMngTab");
                // A refresh with an empty Capture folder shows the no-photo text.
                Press(photos, "btnRefresh");
                Assert.Equal("No capture.", Find<Label>(photos, "labPhotoName").Text);
                string url = StartServer(f);
                try
                {
                    // The same first-contact request is sent twice, and the device must still be
                    // registered only once.
                    Device(c => c.DownloadData(url + "cdata?SN=DEV1&options=all"));
                    Device(c => c.DownloadData(url + "cdata?SN=DEV1&options=all"));
                    Assert.Single(DeviceDal.GetAllList("Server"), d => d.DevSN == "DEV1");
                    // Two punch lines give "OK: 2".
                    Assert.Equal("OK: 2", Device(c => c.UploadData(url + "cdata?SN=DEV1&table=ATTLOG&Stamp=1", Encoding.ASCII.GetBytes("1001\t2024-03-05 08:01:02\t0\t1\n1002\t2024-03-05 08:05:00\t1\t1\n"))));
                    // A USER line and an OPLOG line are each counted.
                    Assert.Equal("OK: 2", Device(c => c.UploadData(url + "cdata?SN=DEV1&table=OPERLOG&Stamp=2", Encoding.ASCII.GetBytes("USER PIN=1001\tName=Ana\tPri=0\nOPLOG 6\t0\t2024-03-05 09:00:00\t1001\t2\t0\t0\n"))));
                    byte[] jpeg;
                    using (MemoryStream ms = new MemoryStream())
                    using (Bitmap b = new Bitmap(8, 6))
                    {
                        // Builds a real JPEG from an 8×6 bitmap so that the photo tab can load it
                        // later.
                        b.Save(ms, ImageFormat.Jpeg);
                        jpeg = ms.ToArray();
                    }
                    // This header has no size field, and the image bytes follow the NUL byte.
                    Assert.Equal("OK", Device(c => c.UploadData(url + "cdata?SN=DEV1&table=ATTPHOTO&Stamp=3", Encoding.ASCII.GetBytes("PIN=20240305080102-1001.jpg\nSN=DEV1\nCMD=uploadphoto\0").Concat(jpeg).ToArray())));

                    // In standalone mode the device screens and the SMS upload use the database "Server".
                    Control devices = Find<Control>(f, "DevManageTab");
                    PickDatabase(devices, "Server");
                    Press(devices, "btnGetAllDev");
                    Assert.Equal("DEV1", Find<ListView>(devices, "lvDevice").Items.Cast<ListViewItem>().Single().SubItems[1].Text);
                    Control sms = Find<Control>(f, "SMSMngTab");
                    PickDatabase(sms, "Server");
                    Press(sms, "btnSMSMngNew");
                    Find<TextBox>(sms, "txtSMSContent").Text = "Hello all";
                    // The first add has no SMS ID, so only the validation message appears; the
                    // single row found after the second add shows nothing was saved the first
                    // time.
                    Press(sms, "btnSMSMngAdd");
                    Assert.Equal("Please enter the SMS ID", Find<Label>(sms, "labSMSMsg").Text);
                    Find<TextBox>(sms, "txtSMSID").Text = "7";
                    Press(sms, "btnSMSMngAdd");
                    ListViewItem saved = Find<ListView>(sms, "lstSMSInfo").Items.Cast<ListViewItem>().Single();
                    Assert.Equal("7", saved.Text);
                    Find<ComboBox>(sms, "cbSMSDevSn").Text = "DEV1";
                    // Uploading with no row selected fails with the queuing message; once the
                    // saved row is selected, the upload succeeds.
                    saved.Selected = false;
                    Press(sms, "btnSMSMngUpload");
                    Assert.Equal("Queuing the SMS failed", Find<Label>(sms, "labSMSMsg").Text);
                    saved.Selected = true;
                    Press(sms, "btnSMSMngUpload");
                    Assert.Equal("Upload done", Find<Label>(sms, "labSMSMsg").Text);
                    // The device polls getrequest for the queued command. The reply is split at
                    // its first two colons: the middle field is the command ID and the rest is the
                    // command.
                    string command = Device(c => c.DownloadData(url + "getrequest?SN=DEV1"));
                    Assert.StartsWith("DATA UPDATE SMS MSG=Hello all\tTAG=253\tUID=7\tMIN=60", command.Split(new[] { ':' }, 3)[2]);
                    // Reporting Return=0 for that ID completes the command, so the Dev CMds tab
                    // below shows a return of 0 and a recorded time.
                    Assert.Equal("OK", Device(c => c.UploadData(url + "devicecmd?SN=DEV1", Encoding.ASCII.GetBytes("ID=" + command.Split(':')[1] + "&Return=0&CMD=DATA"))));
                }
                finally
                {
                    // Pressing the start button again stops the server even if an assertion
                    // failed, which frees the port.
                    Press(f, "btnRunServer");
                }

                Control tab = Find<Control>(f, "AttlogManageTab");
                // A clear with no load running does not cut the next load short.
                Press(tab, "btnClearListAttLog");
                Press(tab, "btnGetAllAttlog");
                // Rows are compared by their PIN and time columns after sorting, so load order
                // does not matter. The time shows as dd/MM/yyyy HH:mm:ss.
                Assert.Equal(new[] { "1001 05/03/2024 08:01:02", "1002 05/03/2024 08:05:00" }, Find<ListView>(tab, "lvAttlogs").Items.Cast<ListViewItem>().Select(i => i.SubItems[2].Text + " " + i.SubItems[4].Text).OrderBy(s => s));
                tab = Find<Control>(f, "UserMngTab");
                Press(tab, "btnGetAllUser");
                // The pushed USER line appears in the user list with its PIN and name.
                Assert.Contains(Find<ListView>(tab, "lvUserInfo").Items.Cast<ListViewItem>(), i => i.SubItems[2].Text == "1001" && i.SubItems[3].Text == "Ana");
                tab = Find<Control>(f, "OpLogMngTab");
                Press(tab, "btnGetAllOplog");
                Assert.Single(Find<ListView>(tab, "lvOplog").Items);
                tab = Find<Control>(f, "AttphotoMngTab");
                Press(tab, "btnRefresh");
                Assert.Single(Find<ListView>(tab, "lvAttPhoto").Items);
                tab = Find<Control>(f, "OpLogDevCMDTab");
                Press(tab, "btnGetAllOplog");
                ListViewItem cmd = Find<ListView>(tab, "lvOplog").Items.Cast<ListViewItem>().Single();
                Assert.Equal("0", cmd.SubItems[7].Text);
                // The time column must not hold the minimum date, so a time was recorded for the
                // command.
                Assert.NotEqual(DateTime.MinValue.ToString("dd/MM/yyyy HH:mm:ss"), cmd.SubItems[6].Text);
                Assert.Empty(boxes.Texts);
            }

            // A restart in the same folder keeps the device once.
            CommonClass.RefreshSystmIniData();
            SqliteHelper2.checkServerDBExist();
            // The device appears only once after the startup steps are replayed without clearing
            // the folder.
            Assert.Single(DeviceDal.GetAllList("Server"), d => d.DevSN == "DEV1");
        }

        [Fact]
        public void PushedTemplatesCountOnTheRowOfTheirUser()
        {
            using (MainForm f = new MainForm())
            {
                f.Show();
                Application.DoEvents();
                UserMngTab users = (UserMngTab)f.Controls.Find("UserMngTab", true)[0];
                // Rows are added directly without a server. The first column is a running number,
                // followed by serial, PIN, name, privilege and card.
                users.lstUserInfoAdd(new UserInfoModel { PIN = "7", UserName = "Ann", DevSN = "SN1", Pri = "0", IDCard = "123" });
                users.lstUserInfoAdd(new UserInfoModel { PIN = "8", UserName = "Bob", DevSN = "SN1", Pri = "14", IDCard = "" });
                // Two FP10 templates for PIN 7 give it 2 in the FP10 column. Counts for FP9, face
                // and BIODATA go to their own columns, in that order: FP9, FP10, face, BIODATA. A
                // template for PIN 9, which has no row, changes nothing.
                users.UpdateUserFP10Info(new FPVer10Model { PIN = "7", FID = "0" });
                users.UpdateUserFP10Info(new FPVer10Model { PIN = "7", FID = "1" });
                users.UpdateUserFP9Info(new FPVer9Model { PIN = "8", FID = "0" });
                users.UpdateUserFaceInfo(new FaceModel { PIN = "8", FID = "0" });
                users.UpdateUserBIODATAInfo(new BioData { PIN = "7" });
                users.UpdateUserFP10Info(new FPVer10Model { PIN = "9", FID = "0" });

                Assert.Equal(new[] { "1 SN1 7 Ann 0 123 0 2 0 1", "2 SN1 8 Bob 14  1 0 1 0" },
                    Find<ListView>(f, "lvUserInfo").Items.Cast<ListViewItem>().Select(i => string.Join(" ", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(c => c.Text))));
            }
        }

        [Fact]
        public void ADeviceSyncRefreshesTheRowOfItsSerialNumber()
        {
            using (MainForm f = new MainForm())
            {
                f.Show();
                Application.DoEvents();
                // There are three syncs, two of them for SN1. The second SN1 sync updates the
                // first row instead of adding one, replacing its stamp and transfer flags.
                Push(f, "listenClient_OnDeviceSync", new DeviceModel { DevSN = "SN1", ATTLOGStamp = "1", TransFlag = "TransData AttLog" });
                Push(f, "listenClient_OnDeviceSync", new DeviceModel { DevSN = "SN2", ATTLOGStamp = "5" });
                Push(f, "listenClient_OnDeviceSync", new DeviceModel { DevSN = "SN1", ATTLOGStamp = "9", TransFlag = "TransData AttLog OpLog" });

                ListView list = Find<ListView>(f, "lvDevice");
                Assert.Equal(new[] { "SN1", "SN2" }, list.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text));
                // Column 6 holds the ATTLOG stamp and column 9 the transfer flags.
                Assert.Equal("9", list.Items[0].SubItems[6].Text);
                Assert.Equal("TransData AttLog OpLog", list.Items[0].SubItems[9].Text);
            }
        }
    }

    public class ServerModeTests
    {
        [Fact]
        public void TheWizardAddsACompanyDatabaseWhereItsDevicePunchesAndGetsItsSms()
        {
            // A company database on the SQL Server stand-in build.sh starts, made as a DBA would.
            string server = "127.0.0.1," + (Environment.GetEnvironmentVariable("SQLSERVER_PORT") ?? "14330");
            // A new database name for every run, so no database from an earlier run is found.
            string db = "Co" + Guid.NewGuid().ToString("N").Substring(0, 8);
            using (SqlConnection conn = new SqlConnection("Data Source=" + server + ";User ID=sa;Password=Standin.1"))
            {
                conn.Open();
                // Only the empty database is created; the program's wizard has to build the tables
                // itself.
                new SqlCommand("CREATE DATABASE " + db, conn).ExecuteNonQuery();
            }
            // ObneDexWeb.ini beside the program switches it to server mode.
            string marker = Path.Combine(CommonClass.ExeFolder, "ObneDexWeb.ini");
            File.WriteAllText(marker, "");
            // The marker is written before StartBehindTheCheck, so the settings read there switch
            // the program to server mode.
            MainFormTests.StartBehindTheCheck();
            try
            {
                using (MessageBoxes boxes = new MessageBoxes())
                using (MainForm f = new MainForm())
                using (SQLServerConnection wizard = new SQLServerConnection())
                {
                    f.Show();
                    wizard.Show();
                    using (AccessControls.User_Edit add = new AccessControls.User_Edit("0", "0"))
                    {
                        // The company form is filled field by field with a local name and the SQL
                        // Server details, then saved.
                        add.Show();
                        foreach (string[] field in new[] { new[] { "txtCompany", "Acme" }, new[] { "txtDBName", db }, new[] { "txtSQLServer", server },
                            new[] { "txtSQLDBName", db }, new[] { "txtSQLUser", "sa" }, new[] { "txtSQLPassword", "Standin.1" } })
                            MainFormTests.Find<TextBox>(add, field[0]).Text = field[1];
                        MainFormTests.Find<Button>(add, "btnSave").PerformClick();
                    }
                    // Listing all entries shows the new database. Its row is found by the name in
                    // column 2 and selected before the tables are created on the server.
                    MainFormTests.Find<RadioButton>(wizard, "rbAllUsers").PerformClick();
                    ListViewItem row = MainFormTests.Find<ListView>(wizard, "lv_UsersList").Items.Cast<ListViewItem>().Single(i => i.SubItems[2].Text == db);
                    row.Selected = true;
                    MainFormTests.Find<Button>(wizard, "btnCreateDBTables").PerformClick();
                    // Device_Edit takes a list row whose second field carries the first column of
                    // the selected company row.
                    using (AccessControls.Device_Edit device = new AccessControls.Device_Edit(new ListViewItem(new[] { "0", row.Text, "", "2000", "0" })))
                    {
                        device.Show();
                        MainFormTests.Find<TextBox>(device, "txtDevSN").Text = "DEV7";
                        MainFormTests.Find<Button>(device, "btnSave").PerformClick();
                    }

                    string url = MainFormTests.StartServer(f);
                    MainFormTests.Device(c => c.DownloadData(url + "cdata?SN=DEV7&options=all"));
                    Assert.Equal("OK: 2", MainFormTests.Device(c => c.UploadData(url + "cdata?SN=DEV7&table=ATTLOG&Stamp=1", Encoding.ASCII.GetBytes("1001\t2024-03-05 08:01:02\t0\t1\n1002\t2024-03-05 08:05:00\t1\t1\n"))));
                    // The punches land in the company database, which is looked up by its name.
                    Assert.Equal(new[] { "1001", "1002" }, AttLogDal.Get(db).Select(a => a.PIN));
                    // The minute's timer tick converts on a worker thread, which ends when it is done.
                    typeof(MainForm).GetMethod("timer1_Tick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(f, new object[] { null, EventArgs.Empty });
                    // The worker is held in the private field t. Messages are pumped for up to ten
                    // seconds while it runs.
                    Thread worker = (Thread)typeof(MainForm).GetField("t", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f);
                    for (DateTime end = DateTime.Now.AddSeconds(10); worker.IsAlive && DateTime.Now < end; )
                        Application.DoEvents();
                    Assert.False(worker.IsAlive);

                    Control sms = MainFormTests.Find<Control>(f, "SMSMngTab");
                    // The company database is now offered in the SMS tab's list.
                    MainFormTests.PickDatabase(sms, db);
                    MainFormTests.Press(sms, "btnSMSMngNew");
                    MainFormTests.Find<TextBox>(sms, "txtSMSID").Text = "5";
                    MainFormTests.Find<TextBox>(sms, "txtSMSContent").Text = "Welcome";
                    MainFormTests.Press(sms, "btnSMSMngAdd");
                    MainFormTests.Find<ListView>(sms, "lstSMSInfo").Items[0].Selected = true;
                    MainFormTests.Find<ComboBox>(sms, "cbSMSDevSn").Text = "DEV7";
                    MainFormTests.Press(sms, "btnSMSMngUpload");
                    Assert.StartsWith("DATA UPDATE SMS MSG=Welcome\tTAG=253\tUID=5\tMIN=60", MainFormTests.Device(c => c.DownloadData(url + "getrequest?SN=DEV7")).Split(new[] { ':' }, 3)[2]);
                    MainFormTests.Press(f, "btnRunServer");
                    Assert.Empty(boxes.Texts);
                }
            }
            finally
            {
                // Removes the marker and clears server mode even if the test failed, so later
                // tests run in client mode.
                File.Delete(marker);
                CommonClass.gConnRec.Iservermode = false;
            }
            // Started again in that folder without ObneDexWeb.ini: client mode writes no company
            // database, so none is offered.
            SqliteHelper2.CachedDBList.Clear();
            // A new SMS tab builds its list from the cleared cache, and it offers only an empty
            // entry and Server.
            using (SMSMngTab sms = new SMSMngTab())
                Assert.Equal(new object[] { "", "Server" }, MainFormTests.Find<ComboBox>(sms, "cmb_DBID").Items.Cast<object>());
        }
    }

    public class CommInfoTests
    {
        [Fact]
        public void ThePanelShowsTrafficWithoutTheTransportHeadersClearsAndPauses()
        {
            using (Form host = new Form())
            {
                // The panel is hosted on a bare form, so no server and no main window are needed.
                CommInfoMng comm = new CommInfoMng { Parent = host };
                host.Show();
                RichTextBox text = (RichTextBox)comm.Controls.Find("rtbCommInfo", true)[0];
                Button pause = (Button)comm.Controls.Find("btPause", true)[0];

                // Direction 0 is labelled as received data and 1 as sent data. The request line
                // and body stay, while the header lines are dropped.
                comm.AddCommInfo("POST /iclock/cdata?SN=A1&table=ATTLOG HTTP/1.1\r\nUser-Agent: iClock\r\nAccept: */*\r\nContent-Length: 20\r\n\r\n1\t2026-12-15 08:00:00\r\n", 0);
                comm.AddCommInfo("OK\r\n", 1);
                Assert.Contains("Sever Receive Data:", text.Text);
                Assert.Contains("POST /iclock/cdata?SN=A1&table=ATTLOG HTTP/1.1", text.Text);
                Assert.DoesNotContain("User-Agent", text.Text);
                Assert.DoesNotContain("Accept", text.Text);
                Assert.Contains("Sever Send Data:", text.Text);

                ((Button)comm.Controls.Find("btClear", true)[0]).PerformClick();
                Assert.Equal("", text.Text);

                // Pausing sets the shared IsPausedOnlineview flag, and the panel then ignores new
                // text. The finally block resumes so that the flag does not stay set for later
                // tests.
                pause.PerformClick();
                try
                {
                    Assert.Equal("Resume", pause.Text);
                    Assert.True(CommonClass.gConnRec.IsPausedOnlineview);
                    comm.AddCommInfo("GET /iclock/getrequest?SN=A1 HTTP/1.1\r\n", 0);
                    Assert.Equal("", text.Text);
                }
                finally
                {
                    pause.PerformClick();
                }
                Assert.Equal("Pause", pause.Text);
                Assert.False(CommonClass.gConnRec.IsPausedOnlineview);
            }
        }
    }

    public class AttPhotoTests
    {
        public AttPhotoTests()
        {
            MainFormTests.StartBehindTheCheck();
        }

        [Fact]
        public void TheTabListsTheCapturedPhotosAndPreviewsTheChosenOne()
        {
            // The constructor has just recreated Capture empty, so only the two files below will
            // be listed.
            string capture = Path.Combine(Directory.GetCurrentDirectory(), "Capture");
            Directory.CreateDirectory(capture);
            // One file name has a dash and a PIN after the time, and the other has none; the tab
            // marks them pass and bad.
            string pass = Path.Combine(capture, "20261215080000-7.jpg"), bad = Path.Combine(capture, "20261215080500.jpg");
            using (Bitmap b = new Bitmap(8, 6)) b.Save(pass, ImageFormat.Jpeg);
            using (Bitmap b = new Bitmap(4, 4)) b.Save(bad, ImageFormat.Jpeg);
            try
            {
                using (Form host = new Form())
                {
                    AttphotoMngTab tab = new AttphotoMngTab { Parent = host };
                    host.Show();
                    ListView list = (ListView)tab.Controls.Find("lvAttPhoto", true)[0];
                    PictureBox picture = (PictureBox)tab.Controls.Find("picAttpho", true)[0];

                    ((Button)tab.Controls.Find("btnRefresh", true)[0]).PerformClick();
                    // A refresh lists the files but previews none until a row is chosen.
                    Assert.Null(picture.Image);
                    Assert.Equal(new[] { "20261215080000-7.jpg pass", "20261215080500.jpg bad" },
                        list.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text + " " + i.SubItems[2].Text).OrderBy(s => s));

                    // Selecting a row loads that file into the picture box and shows its name.
                    list.Items.Cast<ListViewItem>().Single(i => i.SubItems[2].Text == "bad").Selected = true;
                    Assert.Equal(new Size(4, 4), picture.Image.Size);
                    Assert.Equal("20261215080500.jpg", tab.Controls.Find("labPhotoName", true)[0].Text);

                    // A photo the listener reports is shown at once.
                    tab.ShowAttPhoto(pass);
                    Assert.Equal(new Size(8, 6), picture.Image.Size);
                    // The shown image is released before Capture is deleted in finally.
                    picture.Image.Dispose();
                    picture.Image = null;
                }
            }
            finally
            {
                Directory.Delete(capture, true);
            }
        }
    }
}
