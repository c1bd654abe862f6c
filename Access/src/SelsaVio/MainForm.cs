/*
 * Runs the main window of a server that receives data pushed by devices. It loads captions from
 * language ini files, places one tab control in each tab page, and starts or stops a listener on a
 * chosen local IPv4 address and port. The listener runs on its own thread and raises events. Each
 * handler looks up the database for the sending device's serial number, stores the record through
 * a Dal class and refreshes the matching tab. A config file beside the executable turns on server
 * mode, which enables a one-minute timer that exports transactions for each output file through a
 * native routine; a shared PullStarted flag keeps these passes from overlapping, and stopping or
 * closing runs one more pass.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;
using Model;
using Dal;
using Utils;
using SelsaVio.Commu;
using SelsaVio.NewControl;
using Access; using System.Reflection;

namespace SelsaVio
{
    public class MainForm : Form
    {
        /// <summary>
        /// Holds the thread most recently started by RunConvertTransThread; each start replaces
        /// this reference.
        /// </summary>
        Thread t;

#region Variable Definition
        /// <summary>
        /// Native export routine that ConvertTransactions calls once per output file; its return
        /// value and the error count passed back through cErrorRecord are not read.
        /// </summary>
        [DllImport("BISReg.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ConvertTrasnaction(bool Isregistered, ref int cErrorRecord, bool ISMySQLFile);

        /// <summary>
        /// A new listener is created on each start; StopListening acts only when this is non-null
        /// and reports Listening.
        /// </summary>
        private ListenClientOld listenClient = null;
        private Thread listenClientThread = null;
        /// <summary>
        /// LoadLng replaces this with the localised label prefix plus a fixed version number, and
        /// the language handler then passes it to commInfo.
        /// </summary>
        private string VersionString = "Version: ";
        /// <summary>
        /// These captions also hold the server state: the click and close handlers compare
        /// btnRunServer.Text with them to decide whether to start or stop, so they must match the
        /// button text after every language change.
        /// </summary>
        private string START_SERVER = "Start";
        private string STOP_SERVER = "Stop";

        /// <summary>
        /// Opened from option.ini by LoadCurLng and reused by the language handler to look up the
        /// language file and save the choice.
        /// </summary>
        private Ini option = null;

        /// <summary>
        /// Each tab control is created with the form but is only given a parent tab page and docked
        /// in MainForm_Load.
        /// </summary>
        OpLogMngTab oplogTab = new OpLogMngTab();
        AttlogManageTab attTab = new AttlogManageTab();
        UserMngTab userTab = new UserMngTab();
        DevManageTab devTab = new DevManageTab();
        OpLogDevCMDTab devcmdTab = new OpLogDevCMDTab();
        OfflineSdkTab offlinetab = new OfflineSdkTab();
        SelsaVio.NewControl.AttphotoMngTab attPhotoTab = new AttphotoMngTab();
        SMSMngTab smsTab = new SMSMngTab();
        
        /// <summary>
        /// Bottom log pane that shows listener errors, traffic and the version text.
        /// </summary>
        UCCommInfo commInfo = new UCCommInfo();
#endregion

        #region MainForm initialization
        public MainForm()
        {
            // Sets the UI thread's culture before any control is built, so text such as the port
            // is parsed and formatted the same way on any machine.
            Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-us");

            InitializeComponent();
            this.ResizeRedraw = true;
        }

        /// <summary>
        /// Reads the MainForm section of the given language file, with the path taken relative to
        /// the current working directory. If any read throws, the message is shown and the captions
        /// not yet reached keep their old text.
        /// </summary>
        private void LoadLng(string curlngPath)
        {
            try
            {
                Ini ini = new Ini(System.IO.Directory.GetCurrentDirectory() + "/" + curlngPath);

                labServerIP.Text = ini.Read("MainForm", "labServerIP");
                labServerPort.Text = ini.Read("MainForm", "labServerPort");

                tabAttLogMng.Text = ini.Read("MainForm", "tabAttLogMng");
                tabOpLogMng.Text = ini.Read("MainForm", "tabOpLogMng");
                tabAttPicMng.Text = ini.Read("MainForm", "tabAttPicMng");
                tabDevMng.Text = ini.Read("MainForm", "tabDevMng");
                tabUsrMng.Text = ini.Read("MainForm", "tabUsrMng");
                tabSMSMng.Text = ini.Read("MainForm", "tabSMSMng");

                VersionString = ini.Read("MainForm", "labVersion") + "5.0.26";

                START_SERVER = ini.Read("MainForm", "Start");
                STOP_SERVER = ini.Read("MainForm", "Stop");
                btnRunServer.Text = START_SERVER;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Load the Current Language
        /// </summary>
        private void LoadCurLng()
        {
            try
            {
                // supportLng is a comma-separated list, so a value such as A,B adds two entries.
                // When curLanguage matches one of them, setting Text selects that item, which
                // raises SelectedIndexChanged and loads the language files.
                string curLng = "";
                string curLngPath = "";
                option = new Ini(System.IO.Directory.GetCurrentDirectory() + "/option.ini");

                string sL = option.Read("SupportLanguage", "supportLng");
                string[] sLs = sL.Split(',');

                foreach (string s in sLs) {
                    cboLanguage.Items.Add(s);
                }


                curLng = option.Read("SupportLanguage", "curLanguage");
                curLngPath = option.Read("SupportLanguage", curLng);
                cboLanguage.Text = curLng;
            }
            catch
            {
                // On any failure the box shows English, and the items added before the failure
                // stay in the list.
                cboLanguage.Text = "English";
            }
        }

        /// <summary>
        /// Finds the file for the chosen language in option.ini and passes it to the form and to
        /// each tab's LoadLng. It then shows the version text and saves the choice as curLanguage,
        /// so the next start opens the same language.
        /// </summary>
        private void cboLanguage_SelectedIndexChanged(object sender, EventArgs e)
        {

            string curLngPath = "";
            try
            {
                curLngPath = option.Read("SupportLanguage", cboLanguage.Text);
            }
            catch
            {
                // 如果curPath取不到值,就按English来读取
                curLngPath = "language_en.ini";
            }

            // The form's own LoadLng must run before ShowVersion, because it is what sets
            // VersionString.
            LoadLng(curLngPath);            
            devTab.LoadLng(curLngPath);
            oplogTab.LoadLng(curLngPath);
            attTab.LoadLng(curLngPath);
            userTab.LoadLng(curLngPath);
            attPhotoTab.LoadLng(curLngPath);
            smsTab.LoadLng(curLngPath);
            commInfo.ShowVersion(VersionString);

            option.Write("SupportLanguage", "curLanguage", cboLanguage.Text);
        }

        /// <summary>
        /// Get the server IP address which ip address family is "InterNetwork" in local computer
        /// </summary>
        private void GetServerIP()
        {
            // Get the current local computer's hostname
            IPHostEntry host = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName());
            // Clearing the text first leaves the box blank when no address qualifies.
            cbbServerIP.Text = "";

            /* Get the current local computer's IP address which ip address family is "InterNetwork" */
            foreach (IPAddress ip in host.AddressList)
            {
                if (System.Text.RegularExpressions.Regex.IsMatch(ip.ToString(), @"^((2[0-4]\d|25[0-5]|[01]?\d\d?)\.){3}(2[0-4]\d|25[0-5]|[01]?\d\d?)$"))
                {
                    cbbServerIP.Items.Add(ip.ToString());
                }
            }

            // The first address found becomes the default. With none found, the list stays empty.
            if (cbbServerIP.Items.Count > 0)
                cbbServerIP.SelectedIndex = 0; //default selected IP
        }

        #endregion

        #region MainForm event
        private void MainForm_Load(object sender, EventArgs e)
        {
            // A failure to open the database is ignored so the window still loads.
            try
            {

            SqliteHelper2.openDataBase("");
            }
            catch { }

            string ConfigFile = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location);
            ConfigFile += "\\ObneDexWeb.ini";

            // Server mode is switched on by the presence of ObneDexWeb.ini beside the
            // executable; its content is not read here.
            if (File.Exists(ConfigFile) == true)
            {
                CommonClass.gConnRec.Iservermode = true;
            }

            // The DBConfig button appears only in server mode.
            btnSMSMngNew.Visible=CommonClass.gConnRec.Iservermode;


            //load curLanguage
            LoadCurLng();

            // Fills the address list before the saved settings below get the chance to override
            // it.
            GetServerIP();

            // Outside fullmode, the IP and port held in gConnRec replace the detected address and
            // the designer's default port.
            if (CommonClass.gConnRec.fullmode==false)
            {
                cbbServerIP.Text = CommonClass.gConnRec.IP_Address;
                txtServerPort.Text = CommonClass.gConnRec.TCP_Port;
            }

          
            //load the grouper child UserControl to Form
            oplogTab.Parent = tabOpLogMng;
            oplogTab.Dock = System.Windows.Forms.DockStyle.Fill;

            //load the grouper child UserControl to Form
            attTab.Parent = tabAttLogMng;
            attTab.Dock = System.Windows.Forms.DockStyle.Fill;

            //load the grouper child UserControl to Form
            userTab.Parent = tabUsrMng;
            userTab.Dock = System.Windows.Forms.DockStyle.Fill;

            //load the grouper child UserControl to Form
            devTab.Parent = tabDevMng;
            devTab.Dock = System.Windows.Forms.DockStyle.Fill;

            //load the grouper child UserControl to Form
            attPhotoTab.Parent = tabAttPicMng;
            attPhotoTab.Dock = System.Windows.Forms.DockStyle.Fill;

            //load the grouper child UserControl to Form
            smsTab.Parent = tabSMSMng;
            smsTab.Dock = System.Windows.Forms.DockStyle.Fill;

            //load the grouper child UserControl to Form
            commInfo.Parent = pnlCommInfo;
            commInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            // Empties the log pane before any listener can write to it.
            commInfo.ClearCommInfo();


            devcmdTab.Parent = tabDevHistory;
            devcmdTab.Dock = System.Windows.Forms.DockStyle.Fill;


            offlinetab.Parent = tabOfflineSdk;
            offlinetab.Dock = System.Windows.Forms.DockStyle.Fill;


           // Reads back the port that btnRunServer_Click saved on the last start. The default "0"
           // means nothing is stored; any other value overrides both 8085 and the gConnRec port.
           string ConfigFile2 = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location);
            ConfigFile2 += "\\PushGrServerInfo.ini";

            string sp = IniFileHelper.ReadValue("RunMode", "serverport", ConfigFile2, "0");
            if (sp != "0") txtServerPort.Text = sp;
        }
#endregion

        /* Stared work. */
        private void StartListening( string serverIP, string Port)
        {
            // Builds the listener, attaches every handler, and only then starts the thread, so no
            // event is raised before a handler is attached.
            listenClient = new ListenClientOld();
            listenClient.ServerIP = serverIP;
            // An empty port text falls back to 8081. A non-numeric port makes int.Parse throw
            // before any thread is created.
            int sPort = 8081;
            if (!string.IsNullOrEmpty(Port))
            {
                sPort = int.Parse(Port);
            }

            listenClient.Port = sPort;
            listenClientThread = new Thread(new ThreadStart(listenClient.StartListening));

            listenClient.OnError += new ListenClientOld.ErrorEvent(listenClient_OnError);
            listenClient.OnNewAttLog += new ListenClientOld.NewAttLogEvent(listenClient_OnNewAttLog);//att log event
            listenClient.OnNewUser +=new ListenClientOld.NewUserEvent(listenClient_OnNewUser);
            listenClient.OnNewFPVer9 += new ListenClientOld.NewFPVer9Event(listenClient_OnNewFPVer9);
            listenClient.OnNewFPVer10 += new ListenClientOld.NewFPVer10Event(listenClient_OnNewFPVer10);
            listenClient.OnNewFace += new ListenClientOld.NewFaceEvent(listenClient_OnNewFace);
            listenClient.OnAttPhoto += new ListenClientOld.AttPhotoEvent(listenClient_OnAttPhoto);
            listenClient.OnNewOpLog += new ListenClientOld.NewOpLogEvent(listenClient_OnNewOpLog);
            listenClient.OnDeviceSync += new ListenClientOld.DeviceSyncEvent(listenClient_OnDeviceSync);
            listenClient.OnSendDataEvent +=new ListenClientOld.SendDataEvent(listenClient_OnSendDataEvent);
            listenClient.OnReceiveDataEvent +=new ListenClientOld.ReceiveDataEvent(listenClient_OnReceiveDataEvent);
            listenClient.OnNewBIODATA += new ListenClientOld.NewBIODATAEvent(listenClient_OnNewBIODATA);

            // As a background thread, the listener does not keep the process alive after the
            // window ends.
            listenClientThread.IsBackground = true;

            listenClientThread.Start();
        }

        private void StopListening()
        {
            // Does nothing if the server was never started or has already stopped.
            if (listenClient != null)
            {
                if (listenClient.Listening)
                {
                    listenClient.StopListening();
                }
            }
        }

        private void btnRunServer_Click(object sender, EventArgs e)
        {
            // The button caption decides the action. A caption that matches neither string does
            // nothing.
            if (string.Compare(btnRunServer.Text, START_SERVER) == 0)
            {
                StartListening(cbbServerIP.Text, txtServerPort.Text);

                btnRunServer.Text = STOP_SERVER;
                btnRunServer.ForeColor = Color.Red;
                // The export timer runs only in server mode.
                timer1.Enabled = CommonClass.gConnRec.Iservermode;

                string ConfigFile2 = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location);
                ConfigFile2 += "\\PushGrServerInfo.ini";
                // Saves the port so MainForm_Load can restore it on the next start.
                IniFileHelper.WriteValue("RunMode", "serverport", txtServerPort.Text, ConfigFile2);


            }
            else if (string.Compare(btnRunServer.Text, STOP_SERVER) == 0)
            {
                // After stopping, an export pass runs on the UI thread, and the Stop and Start
                // captions are swapped back.
                StopListening();

                btnRunServer.Text = START_SERVER;
                btnRunServer.ForeColor = Color.Black;
                timer1.Enabled = false;
                ConvertTransactions();
            }
        }

        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            StopListening();

        }

        private void listenClient_OnNewMachine(string sn)
        {
            // Adds a device record holding the serial number to that device's database.
            DeviceModel d = new DeviceModel();
            d.DevSN = sn;
            d.TimeZone = "34";

            // Maps the device serial number to a database name. In fullmode, a blank name drops
            // the record; outside fullmode the name is used as it is.
            string c = SqliteHelper2.GetCurrentDBName(sn);

            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            int rev = DeviceDal.Add(c, d);
        }

        private void listenClient_OnNewAttLog(AttLogModel attlog)
        {
            string c = SqliteHelper2.GetCurrentDBName(attlog.DeviceID);

            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            // The row is shown in the attendance list only when the insert reports more than zero
            // rows.
            if (AttLogDal.Add(c, attlog) > 0)
            {
                attTab.AddNewAttlogInListview(attlog);
            }

        }

        private void listenClient_OnNewOpLog(OpLogModel oplog)
        {
            string c = SqliteHelper2.GetCurrentDBName(oplog.DeviceID);
            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            // As with attendance, the list is updated only after a successful insert.
            if (OpLogDal.Add(c, oplog) > 0)
            {
                oplogTab.AddNewOpLogToListview(oplog);
            }
        }

        private void listenClient_OnNewUser(UserInfoModel user)
        {
            string c = SqliteHelper2.GetCurrentDBName(user.DevSN);
            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            // Works as an upsert keyed by PIN. A new user is inserted and added to the list. An
            // existing user gets the stored ID copied in so Update targets that row, and the list
            // is not changed.
            UserInfoModel u = UserInfoDal.Get(c, user.PIN);

            if (u == null)
            {
                if (UserInfoDal.Add(c, user) > 0)
                {
                    userTab.lstUserInfoAdd(user);
                }
            }
            else
            {
                user.ID = u.ID;
                UserInfoDal.Update(c, user);
            }

        }
        private void listenClient_OnNewFPVer9(FPVer9Model fpver9)
        {
            string c = SqliteHelper2.GetCurrentDBName(fpver9.DevSN);
            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            // The template is stored, and the user tab is updated without checking the insert
            // result. The same holds for the other biometric handlers below.
            FPVer9Dal.Add(c, fpver9);
            userTab.UpdateUserFP9Info(fpver9);

        }

        private void listenClient_OnNewBIODATA(BioData fpver9)
        {
            string c = SqliteHelper2.GetCurrentDBName(fpver9.DevSN);
            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            BioDataDal.Add(c, fpver9);
            userTab.UpdateUserBIODATAInfo(fpver9);

        }

        private void listenClient_OnNewFPVer10(FPVer10Model fpver10)
        {
            string c = SqliteHelper2.GetCurrentDBName(fpver10.DevSN);
            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            FPVer10Dal.Add(c, fpver10);
            userTab.UpdateUserFP10Info(fpver10);
        }

        private void listenClient_OnNewFace(FaceModel face)
        {
            string c = SqliteHelper2.GetCurrentDBName(face.DevSN);
            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            FaceDal.Add(c, face);
            userTab.UpdateUserFaceInfo(face);
        }
        private void listenClient_OnAttPhoto(string Path)
        {
            // Only forwards the photo path to the photo tab; nothing is stored here.
            attPhotoTab.ShowAttPhoto(Path);
        }
        private void listenClient_OnGetVendorName(string sn, string vendorName)
        {
            string c = SqliteHelper2.GetCurrentDBName(sn);
            if (CommonClass.gConnRec.fullmode && c.Trim() == "") return;

            // Stores the vendor name the device reported against its serial number.
            DeviceDal.UpdateVendorName(c, sn, vendorName);
        }

        private void listenClient_OnError(string errMessage)
        {
            // Listener errors go to the log pane with the Error style.
            commInfo.AddCommInfo(errMessage, UCCommInfo.OutputType.Error);
        }

        private void listenClient_OnSendDataEvent(string Data)
        {
            commInfo.AddCommInfo(Data, UCCommInfo.OutputType.Error);
        }

        private void listenClient_OnReceiveDataEvent(string Data)
        {
            // Received data is logged with the Info style.
            commInfo.AddCommInfo(Data, UCCommInfo.OutputType.Info);
        }

        private void listenClient_OnDeviceSync(DeviceModel device)
        {
            // Refreshes the device's row in the device list.
            devTab.lstDevMsgDeviceUpd(device, true);
        }
        private void MainForm_FormClosing_1(object sender, FormClosingEventArgs e)
        {
            // If the server is running when the window closes, the listener is stopped and one
            // export pass runs first.
            if (string.Compare(btnRunServer.Text, START_SERVER) == 0)
            {

            }
            else if (string.Compare(btnRunServer.Text, STOP_SERVER) == 0)
            {
                StopListening();

                btnRunServer.Text = START_SERVER;
                btnRunServer.ForeColor = Color.Black;
                ConvertTransactions();
            }
            try
            {
               // Only client mode calls TransferDataBase on close, and its errors are ignored so
               // closing goes on.
               if (CommonClass.gConnRec.Iservermode == false) SqliteHelper2.TransferDataBase("ObneDexClientDB");
            }
            catch { }


        }

        private void btnSMSMngNew_Click(object sender, EventArgs e)
        {
            SQLServerConnection f = new SQLServerConnection();
            f.Show();
        }

        /// <summary>
        /// The Close button does the same stop and export as closing, and in client mode transfers
        /// the database with an empty name. It then ends the process directly with exit code 0.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            if (string.Compare(btnRunServer.Text, START_SERVER) == 0)
            {

            }
            else if (string.Compare(btnRunServer.Text, STOP_SERVER) == 0)
            {
                StopListening();

                btnRunServer.Text = START_SERVER;
                btnRunServer.ForeColor = Color.Black;
                ConvertTransactions();
            }
            try
            {
                if (CommonClass.gConnRec.Iservermode == false) SqliteHelper2.TransferDataBase("");
            }
            catch { }

            System.Environment.Exit(0);
        }
        /// <summary>
        /// Client mode only turns the timer off. In server mode, PullStarted is a guard shared with
        /// the timer and RunConvertTransThread: it is set on entry and cleared after the loop, so a
        /// second call made during a pass returns at once.
        /// </summary>
        void ConvertTransactions()
        {
            if (CommonClass.gConnRec.Iservermode == false)
            {
                timer1.Enabled = false;
                return;
            }
            if (CommonClass.gConnRec.PullStarted == true) return;
            CommonClass.gConnRec.PullStarted = true;
            for (int i = 0; i < CommonClass.gConnRec.outFiles.Count;i++ )
            {
                try
                {
                    string path = Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location);
                    // Makes sure the SyncTrans folder exists under ParentFolder before any entry
                    // is pointed into it.
                    if (!Directory.Exists(CommonClass.gConnRec.ParentFolder + "\\SyncTrans\\")) Directory.CreateDirectory(CommonClass.gConnRec.ParentFolder + "\\SyncTrans\\");

                    string ConfigFile2 = path + "\\PushIxtatra.ini";
                    // The ini gets the file name the entry holds before the entry is replaced
                    // below.
                    IniFileHelper.WriteValue("outPut", "Serverfilename", CommonClass.gConnRec.outFiles[i].outPutFileName, ConfigFile2);

                    // Replaces the entry, keeping its serial number and database name and building
                    // a new path from them. For example, DBName dev1 gives
                    // ParentFolder\SyncTrans\dev1_ followed by DateTimeLongInt of the current
                    // time.
                    CommonClass.gConnRec.outFiles[i] = new OutFilesRec(CommonClass.gConnRec.outFiles[i].DevSn, CommonClass.gConnRec.outFiles[i].DBName, CommonClass.gConnRec.ParentFolder + "\\SyncTrans\\" + CommonClass.gConnRec.outFiles[i].DBName + "_" + CommonClass.DateTimeLongInt(DateTime.Now).ToString());
                    int Err = 0;
                    ConvertTrasnaction(true, ref Err, false);
                }
                catch { }

                // Lets the window handle its messages between files when the pass runs on the UI
                // thread, as it does from Stop and Close.
                Application.DoEvents();
            }
            CommonClass.gConnRec.PullStarted = false;

        }
        /// <summary>
        /// Runs ConvertTransactions on a separate thread so a timer tick does not block the window;
        /// it applies the same mode and PullStarted checks first.
        /// </summary>
        void RunConvertTransThread()
        {
            if (CommonClass.gConnRec.Iservermode == false)
            {
                timer1.Enabled = false;
                return;
            }
            if (CommonClass.gConnRec.PullStarted == true) return;


           t = new Thread(new ThreadStart(ConvertTransactions));

           t.Start();

           t.IsBackground = true;

        }

        /// <summary>
        /// Fires every 60000 ms (one minute) while enabled. It turns itself off outside server mode
        /// and skips the tick while a pass is running.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            if (CommonClass.gConnRec.Iservermode == false)
            {
                timer1.Enabled = false;
                return;
            }
            if (CommonClass.gConnRec.PullStarted == true) return;
            RunConvertTransThread();
            
        }

        private void MainForm_Resize(object sender, EventArgs e)
        {
            // Minimising hides the window and shows the tray icon instead.
            if (WindowState == FormWindowState.Minimized)
            {
                this.Hide();
                notifyIcon1.Visible = true;
            
            }
        }



        private void notifyIcon1_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // Double-clicking the tray icon shows the window again and restores it to normal size.
            this.Show();
            WindowState = FormWindowState.Normal;
           
        }

        private void MainForm_ResizeEnd(object sender, EventArgs e)
        {
        }

        private void tabDevMng_Click(object sender, EventArgs e)
        {

        }

        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            // When checked, the bottom log pane is hidden so the tabs get the space.
            if (checkBox1.Checked == true)
            {
                pnlCommInfo.Visible = false;

            }
            else
            {
                pnlCommInfo.Visible = true;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component designer generated code

        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Holds the eight tab pages, and MainForm_Load gives each of them a tab control.
        /// </summary>
        private PushTabControl PushOfflineSdkTab;
        private System.Windows.Forms.TabPage tabUsrMng;
        private System.Windows.Forms.TabPage tabAttLogMng;
        private System.Windows.Forms.ImageList ilTabImage;
        private System.Windows.Forms.TabPage tabOpLogMng;
        private System.Windows.Forms.TabPage tabAttPicMng;
        private System.Windows.Forms.GroupBox gbxServer;
        private System.Windows.Forms.Label labServerPort;
        private System.Windows.Forms.Label labServerIP;
        private System.Windows.Forms.TextBox txtServerPort;
        private System.Windows.Forms.Button btnRunServer;
        private System.Windows.Forms.ComboBox cbbServerIP;
        private System.Windows.Forms.ComboBox cboLanguage;
        private System.Windows.Forms.TabPage tabSMSMng;
        private System.Windows.Forms.TabPage tabDevMng;
        private System.Windows.Forms.Panel pnlCommInfo;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Button btnSMSMngNew;
        /// <summary>
        /// Its interval is set to 60000 ms in InitializeComponent, and btnRunServer_Click enables
        /// it only in server mode.
        /// </summary>
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.NotifyIcon notifyIcon1;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.CheckBox checkBox1;
        private System.Windows.Forms.TabPage tabDevHistory;
        private System.Windows.Forms.TabPage tabOfflineSdk;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.ilTabImage = new System.Windows.Forms.ImageList(this.components);
            this.gbxServer = new System.Windows.Forms.GroupBox();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.cboLanguage = new System.Windows.Forms.ComboBox();
            this.cbbServerIP = new System.Windows.Forms.ComboBox();
            this.labServerPort = new System.Windows.Forms.Label();
            this.labServerIP = new System.Windows.Forms.Label();
            this.txtServerPort = new System.Windows.Forms.TextBox();
            this.btnRunServer = new System.Windows.Forms.Button();
            this.pnlCommInfo = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.button1 = new System.Windows.Forms.Button();
            this.btnSMSMngNew = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.notifyIcon1 = new System.Windows.Forms.NotifyIcon(this.components);
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.PushOfflineSdkTab = new PushTabControl();
            this.tabDevMng = new System.Windows.Forms.TabPage();
            this.tabAttLogMng = new System.Windows.Forms.TabPage();
            this.tabOpLogMng = new System.Windows.Forms.TabPage();
            this.tabAttPicMng = new System.Windows.Forms.TabPage();
            this.tabSMSMng = new System.Windows.Forms.TabPage();
            this.tabDevHistory = new System.Windows.Forms.TabPage();
            this.tabUsrMng = new System.Windows.Forms.TabPage();
            this.tabOfflineSdk = new System.Windows.Forms.TabPage();
            this.gbxServer.SuspendLayout();
            this.panel1.SuspendLayout();
            this.PushOfflineSdkTab.SuspendLayout();
            this.SuspendLayout();
            // 
            // ilTabImage
            // 
            this.ilTabImage.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilTabImage.ImageStream")));
            this.ilTabImage.TransparentColor = System.Drawing.Color.Transparent;
            this.ilTabImage.Images.SetKeyName(0, "1.png");
            this.ilTabImage.Images.SetKeyName(1, "2.png");
            this.ilTabImage.Images.SetKeyName(2, "3.png");
            this.ilTabImage.Images.SetKeyName(3, "4.png");
            this.ilTabImage.Images.SetKeyName(4, "5.png");
            this.ilTabImage.Images.SetKeyName(5, "6.png");
            this.ilTabImage.Images.SetKeyName(6, "ZKLogoIco.ico");
            // 
            // gbxServer
            // 
            this.gbxServer.Controls.Add(this.checkBox1);
            this.gbxServer.Controls.Add(this.cboLanguage);
            this.gbxServer.Controls.Add(this.cbbServerIP);
            this.gbxServer.Controls.Add(this.labServerPort);
            this.gbxServer.Controls.Add(this.labServerIP);
            this.gbxServer.Controls.Add(this.txtServerPort);
            this.gbxServer.Controls.Add(this.btnRunServer);
            this.gbxServer.Location = new System.Drawing.Point(615, -1);
            this.gbxServer.Name = "gbxServer";
            this.gbxServer.Size = new System.Drawing.Size(260, 79);
            this.gbxServer.TabIndex = 0;
            this.gbxServer.TabStop = false;
            // 
            // checkBox1
            // 
            this.checkBox1.AutoSize = true;
            this.checkBox1.Location = new System.Drawing.Point(42, 57);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Size = new System.Drawing.Size(68, 17);
            this.checkBox1.TabIndex = 5;
            this.checkBox1.Text = "Hide info";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // cboLanguage
            // 
            this.cboLanguage.FormattingEnabled = true;
            this.cboLanguage.Location = new System.Drawing.Point(177, 36);
            this.cboLanguage.Name = "cboLanguage";
            this.cboLanguage.Size = new System.Drawing.Size(75, 21);
            this.cboLanguage.TabIndex = 4;
            this.cboLanguage.Text = "English";
            this.cboLanguage.SelectedIndexChanged += new System.EventHandler(this.cboLanguage_SelectedIndexChanged);
            // 
            // cbbServerIP
            // 
            this.cbbServerIP.FormattingEnabled = true;
            this.cbbServerIP.Location = new System.Drawing.Point(42, 13);
            this.cbbServerIP.Name = "cbbServerIP";
            this.cbbServerIP.Size = new System.Drawing.Size(116, 21);
            this.cbbServerIP.TabIndex = 3;
            // 
            // labServerPort
            // 
            this.labServerPort.AutoSize = true;
            this.labServerPort.Location = new System.Drawing.Point(8, 40);
            this.labServerPort.Name = "labServerPort";
            this.labServerPort.Size = new System.Drawing.Size(27, 13);
            this.labServerPort.TabIndex = 2;
            this.labServerPort.Text = "Port";
            // 
            // labServerIP
            // 
            this.labServerIP.AutoSize = true;
            this.labServerIP.Location = new System.Drawing.Point(8, 17);
            this.labServerIP.Name = "labServerIP";
            this.labServerIP.Size = new System.Drawing.Size(17, 13);
            this.labServerIP.TabIndex = 2;
            this.labServerIP.Text = "IP";
            // 
            // txtServerPort
            // 
            this.txtServerPort.Location = new System.Drawing.Point(42, 36);
            this.txtServerPort.Name = "txtServerPort";
            this.txtServerPort.Size = new System.Drawing.Size(116, 20);
            this.txtServerPort.TabIndex = 1;
            this.txtServerPort.Text = "8085";
            // 
            // btnRunServer
            // 
            this.btnRunServer.ForeColor = System.Drawing.Color.Black;
            this.btnRunServer.Location = new System.Drawing.Point(177, 12);
            this.btnRunServer.Name = "btnRunServer";
            this.btnRunServer.Size = new System.Drawing.Size(75, 23);
            this.btnRunServer.TabIndex = 0;
            this.btnRunServer.Text = "Start";
            this.btnRunServer.UseVisualStyleBackColor = true;
            this.btnRunServer.Click += new System.EventHandler(this.btnRunServer_Click);
            // 
            // pnlCommInfo
            // 
            this.pnlCommInfo.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlCommInfo.Location = new System.Drawing.Point(0, 473);
            this.pnlCommInfo.Name = "pnlCommInfo";
            this.pnlCommInfo.Size = new System.Drawing.Size(1050, 225);
            this.pnlCommInfo.TabIndex = 2;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.button1);
            this.panel1.Controls.Add(this.btnSMSMngNew);
            this.panel1.Location = new System.Drawing.Point(873, 1);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(151, 71);
            this.panel1.TabIndex = 32;
            // 
            // button1
            // 
            this.button1.BackColor = System.Drawing.Color.Transparent;
            this.button1.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.button1.ImageIndex = 0;
            this.button1.Location = new System.Drawing.Point(80, 3);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(69, 65);
            this.button1.TabIndex = 31;
            this.button1.Text = "Close";
            this.button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // btnSMSMngNew
            // 
            this.btnSMSMngNew.BackColor = System.Drawing.Color.Transparent;
            this.btnSMSMngNew.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.btnSMSMngNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnSMSMngNew.ImageIndex = 0;
            this.btnSMSMngNew.Location = new System.Drawing.Point(4, 3);
            this.btnSMSMngNew.Name = "btnSMSMngNew";
            this.btnSMSMngNew.Size = new System.Drawing.Size(70, 65);
            this.btnSMSMngNew.TabIndex = 30;
            this.btnSMSMngNew.Text = "DBConfig";
            this.btnSMSMngNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnSMSMngNew.UseVisualStyleBackColor = true;
            this.btnSMSMngNew.Click += new System.EventHandler(this.btnSMSMngNew_Click);
            // 
            // timer1
            // 
            this.timer1.Interval = 60000;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // notifyIcon1
            // 
            this.notifyIcon1.BalloonTipText = "Main form";
            this.notifyIcon1.Icon = ((System.Drawing.Icon)(resources.GetObject("notifyIcon1.Icon")));
            this.notifyIcon1.Text = "ZK & Lordezo Push Data";
            this.notifyIcon1.Visible = true;
            this.notifyIcon1.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.notifyIcon1_MouseDoubleClick);
            // 
            // splitter1
            // 
            this.splitter1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.splitter1.Location = new System.Drawing.Point(0, 470);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new System.Drawing.Size(1050, 3);
            this.splitter1.TabIndex = 33;
            this.splitter1.TabStop = false;
            // 
            // PushOfflineSdkTab
            // 
            this.PushOfflineSdkTab.Controls.Add(this.tabDevMng);
            this.PushOfflineSdkTab.Controls.Add(this.tabUsrMng);
            this.PushOfflineSdkTab.Controls.Add(this.tabAttLogMng);
            this.PushOfflineSdkTab.Controls.Add(this.tabOpLogMng);
            this.PushOfflineSdkTab.Controls.Add(this.tabAttPicMng);
            this.PushOfflineSdkTab.Controls.Add(this.tabSMSMng);
            this.PushOfflineSdkTab.Controls.Add(this.tabDevHistory);
            this.PushOfflineSdkTab.Controls.Add(this.tabOfflineSdk);
            this.PushOfflineSdkTab.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PushOfflineSdkTab.ImageList = this.ilTabImage;
            this.PushOfflineSdkTab.ItemSize = new System.Drawing.Size(65, 75);
            this.PushOfflineSdkTab.Location = new System.Drawing.Point(0, 0);
            this.PushOfflineSdkTab.Name = "PushOfflineSdkTab";
            this.PushOfflineSdkTab.SelectedIndex = 0;
            this.PushOfflineSdkTab.Size = new System.Drawing.Size(1050, 698);
            this.PushOfflineSdkTab.SizeMode = System.Windows.Forms.TabSizeMode.Fixed;
            this.PushOfflineSdkTab.TabIndex = 0;
            // 
            // tabDevMng
            // 
            this.tabDevMng.ImageIndex = 0;
            this.tabDevMng.Location = new System.Drawing.Point(4, 79);
            this.tabDevMng.Name = "tabDevMng";
            this.tabDevMng.Padding = new System.Windows.Forms.Padding(3);
            this.tabDevMng.Size = new System.Drawing.Size(1042, 615);
            this.tabDevMng.TabIndex = 0;
            this.tabDevMng.Text = "Device";
            this.tabDevMng.UseVisualStyleBackColor = true;
            this.tabDevMng.Click += new System.EventHandler(this.tabDevMng_Click);
            // 
            // tabAttLogMng
            // 
            this.tabAttLogMng.ImageIndex = 2;
            this.tabAttLogMng.Location = new System.Drawing.Point(4, 79);
            this.tabAttLogMng.Name = "tabAttLogMng";
            this.tabAttLogMng.Size = new System.Drawing.Size(1042, 615);
            this.tabAttLogMng.TabIndex = 2;
            this.tabAttLogMng.Text = "Attlog";
            this.tabAttLogMng.UseVisualStyleBackColor = true;
            // 
            // tabOpLogMng
            // 
            this.tabOpLogMng.ImageIndex = 3;
            this.tabOpLogMng.Location = new System.Drawing.Point(4, 79);
            this.tabOpLogMng.Name = "tabOpLogMng";
            this.tabOpLogMng.Size = new System.Drawing.Size(1042, 615);
            this.tabOpLogMng.TabIndex = 3;
            this.tabOpLogMng.Text = "OpLog";
            this.tabOpLogMng.UseVisualStyleBackColor = true;
            // 
            // tabAttPicMng
            // 
            this.tabAttPicMng.ImageIndex = 4;
            this.tabAttPicMng.Location = new System.Drawing.Point(4, 79);
            this.tabAttPicMng.Name = "tabAttPicMng";
            this.tabAttPicMng.Size = new System.Drawing.Size(1042, 615);
            this.tabAttPicMng.TabIndex = 4;
            this.tabAttPicMng.Text = "Att Photo";
            this.tabAttPicMng.UseVisualStyleBackColor = true;
            // 
            // tabSMSMng
            // 
            this.tabSMSMng.ImageIndex = 5;
            this.tabSMSMng.Location = new System.Drawing.Point(4, 79);
            this.tabSMSMng.Name = "tabSMSMng";
            this.tabSMSMng.Size = new System.Drawing.Size(1042, 615);
            this.tabSMSMng.TabIndex = 5;
            this.tabSMSMng.Text = "SMSMng";
            this.tabSMSMng.UseVisualStyleBackColor = true;
            // 
            // tabDevHistory
            // 
            this.tabDevHistory.ImageIndex = 2;
            this.tabDevHistory.Location = new System.Drawing.Point(4, 79);
            this.tabDevHistory.Name = "tabDevHistory";
            this.tabDevHistory.Size = new System.Drawing.Size(1042, 615);
            this.tabDevHistory.TabIndex = 6;
            this.tabDevHistory.Text = "Dev CMds";
            this.tabDevHistory.UseVisualStyleBackColor = true;
            // 
            // tabUsrMng
            // 
            this.tabUsrMng.ImageIndex = 1;
            this.tabUsrMng.Location = new System.Drawing.Point(4, 79);
            this.tabUsrMng.Name = "tabUsrMng";
            this.tabUsrMng.Padding = new System.Windows.Forms.Padding(3);
            this.tabUsrMng.Size = new System.Drawing.Size(1042, 615);
            this.tabUsrMng.TabIndex = 1;
            this.tabUsrMng.Text = "User";
            this.tabUsrMng.UseVisualStyleBackColor = true;
            // 
            // tabOfflineSdk
            // 
            this.tabOfflineSdk.ImageIndex = 6;
            this.tabOfflineSdk.Location = new System.Drawing.Point(4, 79);
            this.tabOfflineSdk.Name = "tabOfflineSdk";
            this.tabOfflineSdk.Padding = new System.Windows.Forms.Padding(3);
            this.tabOfflineSdk.Size = new System.Drawing.Size(1042, 615);
            this.tabOfflineSdk.TabIndex = 7;
            this.tabOfflineSdk.Text = "Offline Bio ";
            this.tabOfflineSdk.UseVisualStyleBackColor = true;
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1050, 698);
            this.Controls.Add(this.splitter1);
            this.Controls.Add(this.gbxServer);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.pnlCommInfo);
            this.Controls.Add(this.PushOfflineSdkTab);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "MainForm";
            this.Text = "Lordezo & ZK Push System";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing_1);
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.ResizeEnd += new System.EventHandler(this.MainForm_ResizeEnd);
            this.Resize += new System.EventHandler(this.MainForm_Resize);
            this.gbxServer.ResumeLayout(false);
            this.gbxServer.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.PushOfflineSdkTab.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

    }
}
