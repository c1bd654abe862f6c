/*
 * Runs the main window of a device push server. It reads language and connection settings from ini
 * files, docks the tab controls into their pages, and on Start builds a ListenClient on a
 * background thread. That client's events store device records, users, biometric templates and
 * logs in the database mapped to each device's serial number, then refresh the matching tab. In
 * server mode, timer1 periodically starts a worker that gives each outFiles entry a new name and
 * passes the old names one by one to a native converter through an ini key. The Start/Stop button
 * text holds the running state for the start, stop, close and exit paths, and gConnRec.PullStarted
 * keeps conversion runs from overlapping.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using System.Net;
using System.Text.RegularExpressions;
using System.Runtime.InteropServices;
using System.IO;
using SelsaVio.NewControl;
using Dal;
using Model;
using SelsaVio.Commu;
using System.Reflection ;

namespace SelsaVio 
{
    public class MainForm : System.Windows.Forms.Form 
    {
        /// <summary>
        /// Holds the most recent conversion worker started by RunConvertTransThread. Each start
        /// replaces it, and nothing here waits on it.
        /// </summary>
        Thread t;
        /// <summary>
        /// StartListening creates a new instance on every Start. StopListening checks it for null,
        /// so a stop before any start does nothing.
        /// </summary>
        SelsaVio.Commu.ListenClient listenClient = null;

        /// <summary>
        /// Runs listenClient.StartListening. It is created and started in StartListening, and
        /// nothing here clears it.
        /// </summary>
        Thread listenClientThread = null;

        /// <summary>
        /// Custom tab control that holds all eight tab pages declared below.
        /// </summary>
        private PushTabControl  PushOfflineSdkTab;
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
        /// At design time it is enabled with a 60000 ms interval, so it can tick before Start is
        /// pressed. btnRunServer_Click later sets its interval from the timer key and its Enabled
        /// flag from server mode.
        /// </summary>
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.NotifyIcon notifyIcon1;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.CheckBox checkBox1;
        private System.Windows.Forms.TabPage tabDevHistory;
        private System.Windows.Forms.TabPage tabOfflineSdk;
        private System.Windows.Forms.CheckBox chysncAcTransOnly;
        private System.Windows.Forms.CheckBox chTask;
        private System.Windows.Forms.CheckBox chDisableUserPhoto;
        private System.Windows.Forms.CheckBox chDebug;
        private System.ComponentModel.IContainer components = null;

        #region 语言相关
        /// <summary>
        /// LoadLng replaces this with the localized prefix plus ServerInfo.VERSION. Until a
        /// language file is read, it keeps this English default.
        /// </summary>
        string VersionString = "Version: ";
        /// <summary>
        /// START_SERVER and STOP_SERVER are compared with btnRunServer.Text to decide between start
        /// and stop. Button text that matches neither makes the start, stop, close and exit paths
        /// skip the server branch.
        /// </summary>
        string START_SERVER = "Start";
        string STOP_SERVER = "Stop";
        /// <summary>
        /// LoadCurLng loads the option.ini handle, and the language change handler reuses it to map
        /// a language name to its file.
        /// </summary>
        Ini option = null;

        #endregion

        #region 选项卡控件声明
        /// <summary>
        /// The tab controls are built with the form, but they are given a parent page and docked
        /// only in MainForm_Load.
        /// </summary>
        private SelsaVio.NewControl.OpLogMngTab oplogTab = new SelsaVio.NewControl.OpLogMngTab();
        private SelsaVio.NewControl.AttlogManageTab attTab = new SelsaVio.NewControl.AttlogManageTab();
        private SelsaVio.NewControl.UserMngTab userTab = new SelsaVio.NewControl.UserMngTab();
        private SelsaVio.NewControl.DevManageTab devTab = new SelsaVio.NewControl.DevManageTab();
        private SelsaVio.NewControl.OpLogDevCMDTab devcmdTab = new SelsaVio.NewControl.OpLogDevCMDTab();
        private SelsaVio.NewControl.OfflineSdkTab offlinetab = new SelsaVio.NewControl.OfflineSdkTab();
        private SelsaVio.NewControl.AttphotoMngTab attPhotoTab = new SelsaVio.NewControl.AttphotoMngTab();
        private SelsaVio.NewControl.SMSMngTab smsTab = new SelsaVio.NewControl.SMSMngTab();
        private SelsaVio.NewControl.CommInfoMng commInfo = new SelsaVio.NewControl.CommInfoMng();
        #endregion

        public MainForm()
        {
            // Only the current (UI) thread gets the en-US culture.
            Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-us");
            InitializeComponent();
            // Makes WinForms repaint the whole client area on every resize, not only the part that
            // was just exposed.
            this.ResizeRedraw = true;
        }
        /// <summary>
        /// Reads the MainForm section of the given language file into the server labels, the tab
        /// captions and the start/stop strings. An exception is shown in a message box, and the
        /// texts already assigned before it stay changed.
        /// </summary>
        private void LoadLng(string langPath)
        {
            try
            {
               // The path is taken relative to the current directory. For example, language_en.ini
               // becomes <current dir>/language_en.ini.
               Ini  ini = new Ini(Directory.GetCurrentDirectory() + "/" + langPath);

               labServerIP.Text = ini.Read("MainForm", "labServerIP");
               labServerPort.Text = ini.Read("MainForm", "labServerPort");
               tabAttLogMng.Text = ini.Read("MainForm", "tabAttLogMng");
               tabOpLogMng.Text = ini.Read("MainForm", "tabOpLogMng");
               tabAttPicMng.Text = ini.Read("MainForm", "tabAttPicMng");
               tabDevMng.Text = ini.Read("MainForm", "tabDevMng");
               tabUsrMng.Text = ini.Read("MainForm", "tabUsrMng");
               tabSMSMng.Text = ini.Read("MainForm", "tabSMSMng");      

              // The version label is the localized prefix followed by the fixed ServerInfo.VERSION.
              VersionString = ini.Read("MainForm", "labVersion") + ServerInfo.VERSION ;       
              START_SERVER = ini.Read("MainForm", "Start");
              STOP_SERVER = ini.Read("MainForm", "Stop");

              // This puts the button, which serves as the state flag, back to the stopped text.
              btnRunServer.Text = START_SERVER;

            }
            catch ( Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Fills the language list from the comma-separated supportLng entry in option.ini and
        /// selects curLanguage. Any failure falls back to "English".
        /// </summary>
        private void LoadCurLng()
        {
            try
            {
                string curLanguage = "" ;
                string str = "";
                // The handle is kept in the option field so that a later language change can look
                // up the file for the chosen name.
                option = new Ini(Directory.GetCurrentDirectory() + "/option.ini");

                string supLng = option.Read("SupportLanguage", "supportLng");

                // Names are added exactly as split, without trimming. For example, "English,
                // Arabic" gives "English" and " Arabic" with a leading space, and that spaced name
                // is then the key looked up in option.ini.
                string[] array = supLng.Split(',');

                foreach (var lng in array)
                {
                    cboLanguage.Items.Add(lng);                   
                }
                curLanguage = option.Read("SupportLanguage", "curLanguage" );
                str = option.Read("SupportLanguage", curLanguage);

                cboLanguage.Text = curLanguage;

            }

            catch 
            {
                // The combo may already hold some of the names when this fallback runs.
                cboLanguage.Text = "English";
            }

        }

     

        /// <summary>
        /// Runs on every language selection. It reloads this form and the device, oplog, attlog,
        /// user, photo, SMS and comm controls from one file, then shows the version and saves the
        /// choice.
        /// </summary>
        private void cboLanguage_SelectedIndexChanged(object sender, EventArgs e)
        {

            string langPath = "";
            try
            {
                // The selected name maps to a language file in option.ini. If that lookup throws,
                // including when option.ini was never loaded, language_en.ini is used.
                langPath = option.Read("SupportLanguage", cboLanguage.Text);
            }
            catch
            {
                langPath = "language_en.ini";
            }

            // This form goes first because its LoadLng builds VersionString, which ShowVersion
            // needs below.
            LoadLng(langPath);
            devTab.LoadLng(langPath);
            oplogTab.LoadLng(langPath);
            attTab.LoadLng(langPath);
            userTab.LoadLng(langPath);
            attPhotoTab.LoadLng(langPath);
            smsTab.LoadLng(langPath);
            commInfo.LoadLng(langPath);

            commInfo.ShowVersion(VersionString);

            // Remembers the choice for the next start.
            option.Write("SupportLanguage", "curLanguage", cboLanguage.Text);
        }

        /// <summary>
        /// Fills cbbServerIP with this host's IPv4 addresses from DNS and selects the first one.
        /// Any exception from the DNS lookup goes to the caller, MainForm_Load.
        /// </summary>
        private void GetServerIP()
        {
            IPHostEntry Myhost = Dns.GetHostEntry(Dns.GetHostName());
            // Only the text is cleared here. Items added earlier are not removed.
            cbbServerIP.Text = "";

            foreach (IPAddress address in Myhost.AddressList)
            {
                // Keeps only dotted-quad IPv4 addresses with each part from 0 to 255, so IPv6
                // addresses are skipped.
                if (!Regex.IsMatch(address.ToString(),
                      @"^((2[0-4]\d|25[0-5]|[01]?\d\d?)\.){3}(2[0-4]\d|25[0-5]|[01]?\d\d?)$")) continue; // Not IPv4 address

                cbbServerIP.Items.Add(address.ToString());
            }
            // With no IPv4 address found, setting index 0 throws.
            cbbServerIP.SelectedIndex = 0;
        }

        /// <summary>
        /// The order of steps matters. The database and server mode come first, then the language,
        /// then the IP and port defaults, then tab placement, and last the PushGrServerInfo.ini
        /// values, which override IP, port and two check boxes.
        /// </summary>
        private void MainForm_Load(object sender, EventArgs e)
        {

            try
            {
                // Failures opening the database are ignored here.
                SqliteHelper2.openDataBase("");
            }
            catch
            {
            }

           
            string sPath;
            // Ini files here are found next to the exe. The language and option files are read
            // from the current directory instead.
            sPath = (Path.GetDirectoryName(Assembly.GetEntryAssembly().Location));
            sPath = sPath + "\\ObneDexWeb.ini";
            // Server mode is switched on only by the presence of ObneDexWeb.ini next to the
            // exe. Nothing shown here switches it off.
            if (File.Exists(sPath) == true)
            {
                CommonClass.gConnRec.Iservermode = true;
            }

            // The DBConfig button is visible only in server mode.
            btnSMSMngNew.Visible = CommonClass.gConnRec.Iservermode;
            LoadCurLng();
            

            // IP and port are filled in three steps, and the last one wins: local addresses first,
            // then gConnRec outside fullmode, then PushGrServerInfo.ini.
            GetServerIP();

            // In fullmode the local address chosen by GetServerIP stays. Otherwise gConnRec's
            // IP_Address and TCP_Port replace both fields.
            if (!CommonClass.gConnRec.fullmode)
            {
                cbbServerIP.Text = CommonClass.gConnRec.IP_Address;
                txtServerPort.Text = CommonClass.gConnRec.TCP_Port;


            }

            // Each tab control is given its designer-created page as parent and fills it. Only
            // controls given a page here become visible.
            oplogTab.Parent = tabOpLogMng;
            oplogTab.Dock = DockStyle.Fill;
            attTab.Parent = tabAttLogMng;
            attTab.Dock = DockStyle.Fill;
            userTab.Parent = tabUsrMng;
            userTab.Dock = DockStyle.Fill;
            devTab.Parent = tabDevMng;
            devTab.Dock = DockStyle.Fill;
            attPhotoTab.Parent = tabAttPicMng;
            attPhotoTab.Dock = DockStyle.Fill;
            smsTab.Parent = tabSMSMng;
            smsTab.Dock = DockStyle.Fill;
            commInfo.Parent = pnlCommInfo;
            commInfo.Dock = DockStyle.Fill;
            // Starts the communication log panel empty.
            commInfo.ClearCommInfo();

            devcmdTab.Parent = tabDevHistory;
            devcmdTab.Dock = DockStyle.Fill;
            offlinetab.Parent = tabOfflineSdk;
            offlinetab.Dock = DockStyle.Fill;

            sPath = (Path.GetDirectoryName(Assembly.GetEntryAssembly().Location));
            sPath = sPath + "\\PushGrServerInfo.ini";
            string value ;

            // "0" is the missing-key default, so a stored value of "0" counts as not set.
            value = IniFileHelper.ReadValue("RunMode", "serverport", sPath, "0");
            // For example, serverport=8085 in the file replaces whatever GetServerIP or gConnRec
            // put in the port box.
            if (value != "0") txtServerPort.Text = value;

            value = IniFileHelper.ReadValue("RunMode", "serverIP", sPath, "0");
            if (value != "0") cbbServerIP.Text = value;


            // Any stored value other than "0" ticks the box.
            value= IniFileHelper.ReadValue("RunMode", "EnableTimeAcOnlySync", sPath, "0");
            if (value != "0") chysncAcTransOnly.Checked = true;
            else chysncAcTransOnly.Checked = false;

            // DisableUserPhoto follows the same rule. The chDebug value that a start saves is not
            // read back here, so the Debug box starts unchecked.
            value = IniFileHelper.ReadValue("RunMode", "DisableUserPhoto", sPath, "0");
            if (value != "0") chDisableUserPhoto.Checked = true;
            else chDisableUserPhoto.Checked = false;


        }

        /// <summary>
        /// Builds a new ListenClient for each start and runs its listening loop on its own thread.
        /// </summary>
        private void StartListening(string serverIP, string Port)
        {
            // The new instance is stored in the field before its thread starts, so StopListening
            // and the close paths act on this client.
            listenClient = new SelsaVio.Commu.ListenClient();
            listenClient.ServerIP = serverIP;
            // An empty port text falls back to 8081. A non-numeric text makes Int32.Parse throw.
            int port = 8081;

            if (!String.IsNullOrEmpty(Port))
            {
                // For example, "8085" gives 8085. Parsing happens before the thread exists, so a
                // bad port starts nothing.
                port = Int32.Parse(Port);
            }

            listenClient.Port = port;

            // The thread is created here but started only after every handler is attached, so no
            // event is raised before its handler is in place.
            listenClientThread = new Thread(new ThreadStart(listenClient.StartListening));

            // Thirteen events are subscribed, and each handler is defined further down in this
            // class.
            listenClient.OnError += new ListenClient.ErrorEvent(listenClient_OnError);
            listenClient.OnNewAttLog += new ListenClient.NewAttLogEvent(listenClient_OnNewAttLog);
            listenClient.OnNewUser += new ListenClient.NewUserEvent(listenClient_OnNewUser);
            listenClient.OnNewFPVer9 += new ListenClient.NewFPVer9Event(listenClient_OnNewFPVer9);
            listenClient.OnNewFPVer10 += new ListenClient.NewFPVer10Event(listenClient_OnNewFPVer10);
            listenClient.OnNewFace += new ListenClient.NewFaceEvent(listenClient_OnNewFace);
            listenClient.OnAttPhoto += new ListenClient.AttPhotoEvent(listenClient_OnAttPhoto);
            listenClient.OnNewOpLog += new ListenClient.NewOpLogEvent(listenClient_OnNewOpLog);
            listenClient.OnDeviceSync += new ListenClient.DeviceSyncEvent(listenClient_OnDeviceSync);
            listenClient.OnSendDataEvent += new ListenClient.SendDataEvent(listenClient_OnSendDataEvent);
            listenClient.OnReceiveDataEvent += new ListenClient.ReceiveDataEvent(listenClient_OnReceiveDataEvent);
            listenClient.OnNewBIODATA += new ListenClient.NewBIODATAEvent(listenClient_OnNewBIODATA);
            listenClient.OnNewMachine += new ListenClient.NewMachineEvent(listenClient_OnNewMachine);

            



            // As a background thread, the listener does not keep the process alive after the form
            // closes.
            listenClientThread.IsBackground = true;
            listenClientThread.Start();
        }

        /// <summary>
        /// Stops only a client that exists and reports Listening. The field and listenClientThread
        /// are left as they are.
        /// </summary>
        private void StopListening()
        {
            if (listenClient != null)
            {
                if (listenClient.Listening)
                {
                    listenClient.StopListening();
                }
            }
        }

        /// <summary>
        /// Toggles the server. Which branch runs is decided by comparing the button text with the
        /// localized strings.
        /// </summary>
        private void btnRunServer_Click(object sender, EventArgs e)
        {

            // Start and stop are both blocked unless the licence check on the default database
            // passes.
            if (!SqliteHelper2.checDBExistValidLiscence(CommonClass.GetDefaultDatabaseName()))
                return;

            // The Photo folder is relative to the current directory, not to the exe folder used
            // for the ini files.
            string s = System.Environment.CurrentDirectory + "\\Photo";
            if (!Directory.Exists(s))
                Directory.CreateDirectory(s);

            // The button text is the running state. It is compared with the localized START_SERVER
            // and STOP_SERVER strings, so those must match what LoadLng put on the button.
            if (String.Compare(btnRunServer.Text, START_SERVER) == 0)
            {
                // This is the same exe-folder ini that MainForm_Load reads, so the values written
                // below are the ones restored on the next launch.
                string sPath;
                sPath = (Path.GetDirectoryName(Assembly.GetEntryAssembly().Location));
                sPath = sPath + "\\PushGrServerInfo.ini";

                string tm;
                tm = IniFileHelper.ReadValue("RunMode", "timer", sPath, "0");

                // A missing key reads as the default "0". It is then written as 5 and read back,
                // so the first start creates the setting in PushGrServerInfo.ini.
                if (tm == "0")
                {

                    IniFileHelper.WriteValue("RunMode", "timer", "5", sPath);

                    tm = IniFileHelper.ReadValue("RunMode", "timer", sPath, "5");
                }
                // The timer key is in minutes. For example "5" gives 5 * 60 * 1000 = 300000 ms
                // between conversion runs.
                if (tm != "0") timer1.Interval = CommonClass.T11.AsIntegerF(tm) * 60 * 1000;


                // These static flags are copied from the check boxes only here, so changing a box
                // while the server runs does not change them until the next start.
                CommonClass.EnableTimeAcOnlySync = chysncAcTransOnly.Checked;
                CommonClass.DisableUserPhoto = chDisableUserPhoto.Checked;
                CommonClass.DBEBUGMode = chDebug .Checked ;
               
                // A non-numeric port throws inside StartListening. That happens before the button
                // text changes and before any setting is saved.
                StartListening(cbbServerIP.Text, txtServerPort.Text);
                btnRunServer.Text = STOP_SERVER;
                btnRunServer.ForeColor = Color.Red;

                // The conversion timer runs only in server mode.
                timer1.Enabled = CommonClass.gConnRec.Iservermode;

                // Settings are saved only when the server starts, not when it stops.
                IniFileHelper.WriteValue("RunMode", "DisableUserPhoto",CommonClass.T11.IIf(chDisableUserPhoto.Checked,"1","0" ), sPath);
                // IP and port are saved exactly as typed, after StartListening has accepted them.
                IniFileHelper.WriteValue("RunMode", "serverport", txtServerPort.Text, sPath);
                IniFileHelper.WriteValue("RunMode", "serverIP", cbbServerIP.Text, sPath);
                IniFileHelper.WriteValue("RunMode", "EnableTimeAcOnlySync", CommonClass.T11.IIf(chysncAcTransOnly.Checked,"1","0" ), sPath);
                IniFileHelper.WriteValue("RunMode", "chDebug", CommonClass.T11.IIf(chDebug.Checked, "1", "0"), sPath);

            }
            else if (String.Compare(btnRunServer.Text, STOP_SERVER) == 0)
            {
                // The timer is switched off before the final ConvertTransactions. That call
                // returns at once if a worker run still has PullStarted set.
                StopListening();
                btnRunServer.Text = START_SERVER;
                btnRunServer.ForeColor = Color.Black;
                timer1.Enabled = false;
                // Stopping runs one final conversion on the UI thread.
                ConvertTransactions();

            }
        }

        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            StopListening();
        }

        /// <summary>
        /// Builds a device row that holds only the serial number and time zone, and stores it in
        /// the database mapped to that serial.
        /// </summary>
        private void listenClient_OnNewMachine(string sn)
        {
            CommonClass.T11.AddToLog("listenClient_OnNewMachine", 0);

            DeviceModel device = new DeviceModel();
            device.DevSN = sn;
            // Every newly seen device gets the fixed time zone +03:00.
            device.TimeZone = "+03:00";
            // GetCurrentDBName maps a serial number to a database name. Every record handler below
            // repeats this lookup and the fullmode guard.
            string db = SqliteHelper2.GetCurrentDBName(sn, "");

            // In fullmode, a serial number with no mapped database is dropped. Otherwise an empty
            // database name is passed on.
            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device

            if (DeviceDal.Add(db, device) > 0)
            {
            }
        }

        /// <summary>
        /// Only a log that Add reports as stored, with a result above zero, is appended to the
        /// attlog list, so the list shows only saved rows.
        /// </summary>
        private void listenClient_OnNewAttLog(AttLogModel attlog)
        {

            string db = SqliteHelper2.GetCurrentDBName(attlog.DeviceID, "");
            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device

            if (AttLogDal.Add(db, attlog) > 0)
            {
                attTab.AddNewAttlogInListview(attlog,false );
            }

        }

        /// <summary>
        /// Same pattern as the attlog handler: the oplog list grows only when the database Add
        /// succeeds.
        /// </summary>
        private void listenClient_OnNewOpLog(OpLogModel oplog)
        {
            string db = SqliteHelper2.GetCurrentDBName(oplog.DeviceID, "");
            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device

            if (OpLogDal.Add(db, oplog) > 0)
            {
                oplogTab.AddNewOpLogToListview(oplog,false) ;
            }
        }

        private void listenClient_OnNewUser(UserInfoModel user)
        {
            string db = SqliteHelper2.GetCurrentDBName(user .DevSN, "");

            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device

            // Users are matched by PIN. An existing row's ID is copied over so Update targets that
            // row, and only new users are added to the list.
            UserInfoModel tempUser = UserInfoDal.Get(db, user.PIN);
            if (tempUser == null)
            {
                if (UserInfoDal.Add(db, user) > 0)
                {
                    userTab.lstUserInfoAdd(user);
                }
            }
            else
            {
                user.ID = tempUser.ID;
                UserInfoDal.Update(db, user);
            }
        }

        /// <summary>
        /// Stores the template in the device's database and refreshes the matching user's
        /// fingerprint info in the user tab. The bio data, FP10 and face handlers below follow the
        /// same steps.
        /// </summary>
        private void listenClient_OnNewFPVer9(FPVer9Model fpver9)
        {
            string db = SqliteHelper2.GetCurrentDBName(fpver9 .DevSN, "");

            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device
            FPVer9Dal.Add(db, fpver9);
            // The tab is updated whatever Add returns.
            userTab.UpdateUserFP9Info(fpver9);
        }

        private void listenClient_OnNewBIODATA(BioData bioData)
        {
            string db = SqliteHelper2.GetCurrentDBName(bioData.DevSN, "");

            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device
            BioDataDal.Add(db, bioData);
            userTab.UpdateUserBIODATAInfo(bioData);
        }

        private void listenClient_OnNewFPVer10(FPVer10Model fpver10)
        {
            string db = SqliteHelper2.GetCurrentDBName(fpver10.DevSN, "");

            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device

            FPVer10Dal.Add(db, fpver10);
            userTab.UpdateUserFP10Info(fpver10);
        }

        private void listenClient_OnNewFace(FaceModel face)
        {
            string db = SqliteHelper2.GetCurrentDBName(face.DevSN, "");
            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device
            FaceDal.Add(db, face);
            userTab.UpdateUserFaceInfo(face);
        }

        /// <summary>
        /// Photos are shown without the device database lookup the other handlers do.
        /// </summary>
        private void listenClient_OnAttPhoto(string Path)
        {
            attPhotoTab.ShowAttPhoto(Path);
        }

        /// <summary>
        /// Writes the reported vendor name into the device row for this serial, in the database
        /// mapped to it, using the same fullmode guard.
        /// </summary>
        private void listenClient_OnGetVendorName(string sn, string vendorName)
        {
            string db = SqliteHelper2.GetCurrentDBName(sn, "");
            if (CommonClass.gConnRec.fullmode && (db.Trim() == ""))
                return; // skip unfamiliar device

            DeviceDal.UpdateVendorName(db , sn, vendorName);
        }

        private void listenClient_OnError(string errMessage)
        {
            // The second argument is 1 for errors and sent data, and 0 for received data.
            commInfo.AddCommInfo(errMessage,1);
        }

        private void listenClient_OnSendDataEvent(string Data)
        {
            commInfo.AddCommInfo(Data, 1);
        }

        private void listenClient_OnReceiveDataEvent(string Data)
        {
            commInfo.AddCommInfo(Data, 0);
        }

        /// <summary>
        /// A device sync refreshes the device list only. Nothing is written to a database here.
        /// </summary>
        private void listenClient_OnDeviceSync(DeviceModel device)
        {

            devTab.lstDevMsgDeviceUpd(device, true);
        }

        /// <summary>
        /// If the server is running, it is stopped and a last conversion is run before the window
        /// goes away. Transfer errors are ignored.
        /// </summary>
        private void MainForm_FormClosing_1(object sender, FormClosingEventArgs e)
        {
         
            if (String.Compare(btnRunServer.Text, START_SERVER) == 0)
            {
               
            }
            else if (String.Compare(btnRunServer.Text, STOP_SERVER) == 0)
            {
                StopListening();

                btnRunServer.Text = START_SERVER;
                btnRunServer.ForeColor = Color.Black;
                
                ConvertTransactions();
            }


            try
            { 

                if (!CommonClass.gConnRec.Iservermode ) SqliteHelper2.TransferDataBase("ObneDexClientDB");


            }
             catch
            {
            }
         
        }

        /// <summary>
        /// Opens the SQL Server connection dialog modally, with this form as owner, and waits until
        /// it closes.
        /// </summary>
        private void btnSMSMngNew_Click(object sender, EventArgs e)
        {
            SQLServerConnection f = new SQLServerConnection();
            f.ShowDialog(this);
        }

        /// <summary>
        /// Close button: stops a running server with a final conversion, transfers the database
        /// outside server mode, then ends the process with exit code 0.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            if (String.Compare(btnRunServer.Text, START_SERVER) == 0)
            {

            }
            else if (String.Compare(btnRunServer.Text, STOP_SERVER) == 0)
            {
                StopListening();

                btnRunServer.Text = START_SERVER;
                btnRunServer.ForeColor = Color.Black;

                ConvertTransactions();
            }


            try
            {
                // This passes an empty database name, while the closing handler passes
                // "ObneDexClientDB".
                if (!CommonClass.gConnRec.Iservermode) SqliteHelper2.TransferDataBase("");
            }
            catch
            {
            }


            // Environment.Exit does not raise FormClosing, so the stop, convert and database
            // transfer steps from the closing handler are repeated here by hand.
            Environment.Exit(0);   
        }

        /// <summary>
        /// Hands each device's collected output file to the native converter. Runs from the timer
        /// thread, and on the UI thread when the server is stopped or the window closes.
        /// </summary>
        private void ConvertTransactions()
        {
           

            // With sync-only mode on, no conversion runs at all, including the final one on stop
            // or close.
            if (CommonClass.EnableTimeAcOnlySync) return;
            // Besides skipping the run, the timer is switched off, so later ticks stop as well.
            if (!CommonClass.gConnRec.Iservermode )
            {
                timer1.Enabled = false;

                return;
            }


            // PullStarted keeps two runs from overlapping. It is set before any file is touched
            // and cleared only after the last file has been converted.
            if (CommonClass.gConnRec.PullStarted) return;
            this.Text = " Lordezo & ZK Push System :Start Convert Data to attandance system";
            CommonClass.gConnRec.PullStarted = true;

            // Files keeps the current output names. The first loop then gives every outFiles entry
            // a new name, and the second loop converts the old names.
            List<String> Files = new List<String>();
            for (int i = 0; i < CommonClass.gConnRec.outFiles.Count; i++)
            {



                try
                {
                    // With no outFiles entries, both loops are skipped and the flag is simply
                    // reset.
                    Files.Add(CommonClass.gConnRec.outFiles[i].outPutFileName);
                    string sPath;

                    sPath = (Path.GetDirectoryName(Assembly.GetEntryAssembly().Location));
                    // SyncTrans under the exe folder is created on demand, before a new name
                    // pointing into it is assigned.
                    if (!Directory.Exists(sPath + "\\SyncTrans\\")) Directory.CreateDirectory(sPath + "\\SyncTrans\\");

                    string ini;
                    ini =  sPath + "\\PushIxtatra.ini";
                                   

                    // The new name has the form <exe
                    // dir>\SyncTrans\<DBName>_<DateTimeLongInt(now)>, so a DBName of "dev1" yields
                    // SyncTrans\dev1_<stamp>.
                    CommonClass.gConnRec.outFiles[i] = new OutFilesRec(CommonClass.gConnRec.outFiles[i].DevSn, CommonClass.gConnRec.outFiles[i].DBName, (sPath + "\\SyncTrans\\" + CommonClass.gConnRec.outFiles[i].DBName) + "_" + CommonClass.DateTimeLongInt(DateTime.Now).ToString());

                }
                catch
                {
                }
                this.Text = " Lordezo & ZK Push System ";

            }
            // DoEvents handles pending window messages between the two passes. When this runs on
            // the UI thread, timer ticks handled here see PullStarted set and return.
            Application.DoEvents();

            // Second pass: one native call for each old file name, in the order of outFiles.
            for (int i = 0; i < Files.Count; i++)
            {
                // Each file has its own try, so a managed exception on one file does not stop the
                // files after it.
                try
                {
                    string sPath;

                    sPath = (Path.GetDirectoryName(Assembly.GetEntryAssembly().Location));
                    if (!Directory.Exists(sPath + "\\SyncTrans\\")) Directory.CreateDirectory(sPath + "\\SyncTrans\\");

                    string ini;
                    ini =  sPath + "\\PushIxtatra.ini";
                     
                
                    // ConvertTrasnaction takes no file argument. The file to convert is set in
                    // this ini key just before each call, so these two steps must stay in this
                    // order.
                    IniFileHelper.WriteValue("outPut", "Serverfilename", Files[i], ini);   
                   
                    // The error count is reset for each file and is not read afterwards.
                    int cErrorRecord = 0;
                    // Isregistered is always true and ISMySQLFile always false here.
                    ConvertTrasnaction(true, ref cErrorRecord, false);
                  
                   
                }
                catch
                {
                }
                this.Text = " Lordezo & ZK Push System ";
                // Title and pending messages are refreshed after every file, so the window keeps
                // responding during a long run on the UI thread.
                Application.DoEvents();
            }
            // The per-file catches mean this line is reached even when some files failed, so the
            // next tick can start a new run.
            CommonClass.gConnRec.PullStarted = false;
        }
        /// <summary>
        /// Repeats the guards of ConvertTransactions, so a worker thread is started only when a
        /// conversion would actually run.
        /// </summary>
        private void RunConvertTransThread()
        {

            if (CommonClass.EnableTimeAcOnlySync) return;
            if (!CommonClass.gConnRec.Iservermode)
            {
                timer1.Enabled = false;

                return;
            }
            if (CommonClass.gConnRec.PullStarted) return;
                try
                {
                    if (t != null)
                    {
                        t = null;
                    }
                    GC.Collect();
                }
                catch (Exception)
                {
                }
                // Each tick that passes the guards starts a new thread. PullStarted is what keeps
                // two of them from converting at the same time.
                t = new Thread(ConvertTransactions);
                t.Start();
                t.IsBackground = true;
          

           
        }

        /// <summary>
        /// Native converter with the Cdecl convention. By default a C# bool is marshalled as a
        /// 4-byte Win32 BOOL.
        /// </summary>
        [DllImport("BISReg.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ConvertTrasnaction(bool Isregistered, ref int cErrorRecord, bool ISMySQLFile);


        /// <summary>
        /// Ticks only matter in server mode. Outside it, the first tick switches the timer off for
        /// good.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {

            if (!CommonClass.gConnRec.Iservermode)
            {
                timer1.Enabled = false;

                return;
            }

            // A run still in progress uses up this tick. The next try comes one full interval
            // later.
            if (CommonClass.gConnRec.PullStarted) return;
         
            RunConvertTransThread();

        }

        private void MainForm_Resize(object sender, EventArgs e)
        {
            // Minimizing hides the window to the tray icon, and a double-click on the icon
            // restores it.
            if (this.WindowState == FormWindowState.Minimized)
            {
                this.Hide();
                this.notifyIcon1.Visible = true;
            }
            else
            {  //don't place any code here                 
            }
        }

        /// <summary>
        /// Brings back the window that MainForm_Resize hid on minimize. The tray icon stays
        /// visible.
        /// </summary>
        private void notifyIcon1_MouseDoubleClick(object sender, MouseEventArgs e)
        {
              this.Show();
  this.WindowState =FormWindowState.Normal;
        }

        private void MainForm_ResizeEnd(object sender, EventArgs e)
        {

        }

        private void tabDevMng_Click(object sender, EventArgs e)
        {

        }

        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            // "Hide info" hides the communication log panel.
            pnlCommInfo.Visible = !checkBox1.Checked;

        }

        private void PushOfflineSdkTab_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void gbxServer_Enter(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// components owns the timer, the image list and the tray icon, all created with it in
        /// InitializeComponent, so disposing it releases those three.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The tab pages are created empty and filled in MainForm_Load.
        /// FormClosing is wired to MainForm_FormClosing_1, timer1 starts enabled at 60000 ms, and
        /// txtServerPort shows 8085 until an ini value replaces it.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.ilTabImage = new System.Windows.Forms.ImageList(this.components);
            this.gbxServer = new System.Windows.Forms.GroupBox();
            this.chTask = new System.Windows.Forms.CheckBox();
            this.chysncAcTransOnly = new System.Windows.Forms.CheckBox();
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
            this.chDisableUserPhoto = new System.Windows.Forms.CheckBox();
            this.PushOfflineSdkTab = new PushTabControl();
            this.tabDevMng = new System.Windows.Forms.TabPage();
            this.tabUsrMng = new System.Windows.Forms.TabPage();
            this.tabAttLogMng = new System.Windows.Forms.TabPage();
            this.tabOpLogMng = new System.Windows.Forms.TabPage();
            this.tabAttPicMng = new System.Windows.Forms.TabPage();
            this.tabSMSMng = new System.Windows.Forms.TabPage();
            this.tabDevHistory = new System.Windows.Forms.TabPage();
            this.tabOfflineSdk = new System.Windows.Forms.TabPage();
            this.chDebug = new System.Windows.Forms.CheckBox();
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
            this.gbxServer.Controls.Add(this.chDebug);
            this.gbxServer.Controls.Add(this.chDisableUserPhoto);
            this.gbxServer.Controls.Add(this.chTask);
            this.gbxServer.Controls.Add(this.chysncAcTransOnly);
            this.gbxServer.Controls.Add(this.checkBox1);
            this.gbxServer.Controls.Add(this.cboLanguage);
            this.gbxServer.Controls.Add(this.cbbServerIP);
            this.gbxServer.Controls.Add(this.labServerPort);
            this.gbxServer.Controls.Add(this.labServerIP);
            this.gbxServer.Controls.Add(this.txtServerPort);
            this.gbxServer.Controls.Add(this.btnRunServer);
            this.gbxServer.Location = new System.Drawing.Point(539, -1);
            this.gbxServer.Name = "gbxServer";
            this.gbxServer.Size = new System.Drawing.Size(336, 79);
            this.gbxServer.TabIndex = 0;
            this.gbxServer.TabStop = false;
            this.gbxServer.Enter += new System.EventHandler(this.gbxServer_Enter);
            // 
            // chTask
            // 
            this.chTask.AutoSize = true;
            this.chTask.Location = new System.Drawing.Point(258, 15);
            this.chTask.Name = "chTask";
            this.chTask.Size = new System.Drawing.Size(48, 17);
            this.chTask.TabIndex = 7;
            this.chTask.Text = "Task";
            this.chTask.UseVisualStyleBackColor = true;
            // 
            // chysncAcTransOnly
            // 
            this.chysncAcTransOnly.AutoSize = true;
            this.chysncAcTransOnly.Location = new System.Drawing.Point(85, 57);
            this.chysncAcTransOnly.Name = "chysncAcTransOnly";
            this.chysncAcTransOnly.Size = new System.Drawing.Size(119, 17);
            this.chysncAcTransOnly.TabIndex = 6;
            this.chysncAcTransOnly.Text = "Sync Ac Trans Only";
            this.chysncAcTransOnly.UseVisualStyleBackColor = true;
            // 
            // checkBox1
            // 
            this.checkBox1.AutoSize = true;
            this.checkBox1.Location = new System.Drawing.Point(11, 57);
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
            this.timer1.Enabled = true;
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
            // chDisableUserPhoto
            // 
            this.chDisableUserPhoto.AutoSize = true;
            this.chDisableUserPhoto.Location = new System.Drawing.Point(210, 57);
            this.chDisableUserPhoto.Name = "chDisableUserPhoto";
            this.chDisableUserPhoto.Size = new System.Drawing.Size(116, 17);
            this.chDisableUserPhoto.TabIndex = 8;
            this.chDisableUserPhoto.Text = "Disable User Photo";
            this.chDisableUserPhoto.UseVisualStyleBackColor = true;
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
            this.PushOfflineSdkTab.SelectedIndexChanged += new System.EventHandler(this.PushOfflineSdkTab_SelectedIndexChanged);
            // 
            // tabDevMng
            // 
            this.tabDevMng.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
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
            // chDebug
            // 
            this.chDebug.AutoSize = true;
            this.chDebug.Location = new System.Drawing.Point(258, 36);
            this.chDebug.Name = "chDebug";
            this.chDebug.Size = new System.Drawing.Size(57, 17);
            this.chDebug.TabIndex = 9;
            this.chDebug.Text = "Debug";
            this.chDebug.UseVisualStyleBackColor = true;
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
    }
}
