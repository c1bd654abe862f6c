/*
 * Lists message records from the database chosen in cmb_DBID, edits them in a side form and queues
 * them as device commands. Load fills the list through LoadAllSMS and lstSMSAddToList. Selecting a
 * row copies its six columns into the edit fields, and Save parses those fields back into an
 * SMSModel for SMSDal.Add or SMSDal.Update. Upload ignores the edit fields and builds a
 * DeviceCmdModel from the selected row's columns, adding a second command for type 0xfe. Every
 * outcome is reported through SMSMessageShow, which reads the labMsg texts, so LoadLng must run
 * before any click handler.
 */
namespace SelsaVio.NewControl
{
    using Dal;
    using Model;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Threading;
    using System.Windows.Forms;

    /// <summary>
    /// Edits the message table of the database chosen in cmb_DBID. Save adds or updates a row by
    /// SMS ID, Delete removes it, and Upload queues text commands for one device from the selected
    /// list row.
    /// </summary>
    public class SMSMngTab : UserControl
    {
        private Label labUserID;
        private Label labStartTime;
        private Label labValidTime;
        private Label labSMSId;
        private Label labSmsType;
        private Label labSMSContent;
        /// <summary>
        /// Items sit in index order 0, 1, 2, which Save turns into the types 0xfd, 0xfe and 0xff.
        /// LoadLng replaces the designer items in that same order.
        /// </summary>
        private ComboBox cbSMSType;
        /// <summary>
        /// Enabled only while cbSMSType index 1 is chosen, and Save discards its text for every
        /// other type.
        /// </summary>
        private TextBox txtUserID;
        /// <summary>
        /// Save reads this text with Convert.ToDateTime, so it must keep a parseable date and time.
        /// </summary>
        private TextBox txtStartTime;
        /// <summary>
        /// Holds whole minutes. Save parses it with Convert.ToInt32.
        /// </summary>
        private TextBox txtValidMin;
        /// <summary>
        /// This is the key for both Save and Delete, and both parse it with Convert.ToInt32.
        /// </summary>
        private TextBox txtSMSID;
        private TextBox txtSMSContent;
        /// <summary>
        /// Holds one row per message with six subitems in column order. The row text is the SMS ID,
        /// which update and delete use to match rows.
        /// </summary>
        private ListView lstSMSInfo;
        private ColumnHeader colSMSId;
        private ColumnHeader colSMSType;
        private ColumnHeader colValidTime;
        private ColumnHeader colStartTime;
        private ColumnHeader colContent;
        private ColumnHeader colUserID;
        /// <summary>
        /// Refilled with device serials from the chosen database on every drop-down. Its text goes
        /// through GetDevSNCombo before it is used.
        /// </summary>
        private ComboBox cbSMSDevSn;
        private Label labDeviceSel;
        /// <summary>
        /// The status line. Each click handler hides it first, and SMSMessageShow shows it again
        /// with the outcome text.
        /// </summary>
        private Label labSMSMsg;
        private Button btnSMSMngUpload;
        private Button btnSMSMngRemove;
        private Button btnSMSMngAdd;
        private Button btnSMSMngNew;
        private ImageList iSMSMngImg;
        private Panel panel1;
        private Panel panel2;
        /// <summary>
        /// Every data call reads this selection again through GetlistDatabaseName. Changing it
        /// therefore redirects Save, Delete, Upload and the device list, but it does not reload
        /// rows already shown.
        /// </summary>
        private ComboBox cmb_DBID;
        private Label label15;
        private Label label7;
        public SMSMngTab()
        {
            this.dbName = "";
            // There are 13 slots, indexes 0 to 12, filled by LoadLng. Until LoadLng runs they are
            // null.
            this.labMsg = new string[13];
            // InitializeComponent replaces this with a Container that owns iSMSMngImg, and Dispose
            // releases it.
            this.components = null;
            this.InitializeComponent();
            // The database combo is filled before Load, and LoadAllSMS reads its selection.
            CommonClass.listDataFillDatabase("", ref this.cmb_DBID, true, "");
        }

        private string dbName;
        private string[] labMsg;
        private IContainer components;

        /// <summary>
        /// The path is resolved under the current directory. On any exception the error is shown
        /// and the remaining texts keep their old values.
        /// </summary>
        public void LoadLng(string langPath)
        {
            try
            {
                Ini ini = new Ini(Directory.GetCurrentDirectory() + "/" + langPath);
                // Headers are renamed by index, so these six lines depend on the six columns that
                // InitializeComponent adds, in the order ID, Type, Valid, StartTime, Content,
                // UserID.
                this.lstSMSInfo.Columns[0].Text = ini.Read("SMS Manage", "colSMSId");
                this.lstSMSInfo.Columns[1].Text = ini.Read("SMS Manage", "colSMSType");
                this.lstSMSInfo.Columns[2].Text = ini.Read("SMS Manage", "colValidTime");
                this.lstSMSInfo.Columns[3].Text = ini.Read("SMS Manage", "colStartTime");
                this.lstSMSInfo.Columns[4].Text = ini.Read("SMS Manage", "colContent");
                this.lstSMSInfo.Columns[5].Text = ini.Read("SMS Manage", "colUserID");
                this.labSmsType.Text = ini.Read("SMS Manage", "labSmsType");
                this.labSMSId.Text = ini.Read("SMS Manage", "labSMSId");
                this.labValidTime.Text = ini.Read("SMS Manage", "labValidTime");
                this.labStartTime.Text = ini.Read("SMS Manage", "labStartTime");
                this.labSMSContent.Text = ini.Read("SMS Manage", "labSMSContent");
                this.labUserID.Text = ini.Read("SMS Manage", "labUserID");
                this.labDeviceSel.Text = ini.Read("SMS Manage", "labDeviceSel");
                this.btnSMSMngNew.Text = ini.Read("SMS Manage", "btnSMSMngNew");
                this.btnSMSMngAdd.Text = ini.Read("SMS Manage", "btnSMSMngAdd");
                this.btnSMSMngUpload.Text = ini.Read("SMS Manage", "btnSMSMngUpload");
                this.btnSMSMngRemove.Text = ini.Read("SMS Manage", "btnSMSMngRemove");
                // Clearing the items drops the current selection. The entries cbSMSType0 to 2 must
                // stay in the order that maps to 0xfd, 0xfe and 0xff.
                this.cbSMSType.Items.Clear();
                this.cbSMSType.Text = "";
                this.cbSMSType.Items.Add(ini.Read("SMS Manage", "cbSMSType0"));
                this.cbSMSType.Items.Add(ini.Read("SMS Manage", "cbSMSType1"));
                this.cbSMSType.Items.Add(ini.Read("SMS Manage", "cbSMSType2"));
                // The click handlers choose these slots by number. For example, 0 is shown for an
                // empty SMS ID and 10 when Delete finds no record.
                this.labMsg[0] = ini.Read("SMS Manage", "labMsg0");
                this.labMsg[1] = ini.Read("SMS Manage", "labMsg1");
                this.labMsg[2] = ini.Read("SMS Manage", "labMsg2");
                this.labMsg[3] = ini.Read("SMS Manage", "labMsg3");
                this.labMsg[4] = ini.Read("SMS Manage", "labMsg4");
                this.labMsg[5] = ini.Read("SMS Manage", "labMsg5");
                this.labMsg[6] = ini.Read("SMS Manage", "labMsg6");
                this.labMsg[7] = ini.Read("SMS Manage", "labMsg7");
                this.labMsg[8] = ini.Read("SMS Manage", "labMsg8");
                this.labMsg[9] = ini.Read("SMS Manage", "labMsg9");
                this.labMsg[10] = ini.Read("SMS Manage", "labMsg10");
                this.labMsg[11] = ini.Read("SMS Manage", "labMsg11");
                this.labMsg[12] = ini.Read("SMS Manage", "labMsg12");
            }
            catch (Exception exception)
            {
                // A failure part-way leaves the earlier texts translated. If it happens after
                // Items.Clear, cbSMSType can hold fewer than three items.
                MessageBox.Show(exception.Message);
            }
        }

        /// <summary>
        /// msgindex must be 0 to 12.
        /// </summary>
        private void SMSMessageShow(int msgindex)
        {
            // The label must be made visible here because every handler hides it before it starts
            // its checks.
            this.labSMSMsg.Visible = true;
            this.labSMSMsg.Text = this.labMsg[msgindex];
        }

        /// <summary>
        /// Clears the list and rebuilds it from SMSDal.Get for the selected database, keeping the
        /// order in which the data layer returns the records.
        /// </summary>
        private void LoadAllSMS()
        {
            this.lstSMSInfo.Items.Clear();
            foreach (SMSModel model in SMSDal.Get(CommonClass.GetlistDatabaseName(this.cmb_DBID)))
            {
                this.lstSMSAddToList(model);
                // This lets the window repaint while rows are added one by one.
                Application.DoEvents();
            }
        }

        /// <summary>
        /// Runs on every drop-down and once during Load, so devices added later show up without
        /// reloading the tab.
        /// </summary>
        private void cbSMSDevSn_DropDown(object sender, EventArgs e)
        {
            CommonClass.FillAllDevSNToCmbo(CommonClass.GetlistDatabaseName(this.cmb_DBID), ref this.cbSMSDevSn);
        }

        private void SMSMngTab_Load(object sender, EventArgs e)
        {
            // Hides the designer placeholder text until a handler reports something.
            this.labSMSMsg.Visible = false;
            // Replaces the designer start time with the current time in GetNowDateStr's unpadded
            // format.
            this.txtStartTime.Text = this.GetNowDateStr();
            // The box starts disabled because no type is selected yet.
            // cbSMSType_SelectedIndexChanged enables it later for index 1.
            this.txtUserID.Enabled = false;
            // The list holds the database selected at load time. Save, Delete and Upload read
            // cmb_DBID again on each click.
            this.LoadAllSMS();
            // Calls the drop-down handler directly so the device combo is filled before it is
            // first opened.
            this.cbSMSDevSn_DropDown(sender, e);
            // This is a static setting, so it turns off the cross-thread check for every control
            // in the process.
            Control.CheckForIllegalCrossThreadCalls = false;
        }

        /// <summary>
        /// Appends one row. Each SubItems.Add below targets Items.Count - 1, which is the item that
        /// was just added.
        /// </summary>
        public void lstSMSAddToList(SMSModel sms)
        {
            // Subitems must stay in the column order ID, Type, Valid, StartTime, Content, UserID.
            // The selection, update and upload code read them by these indexes.
            this.lstSMSInfo.Items.Add(sms.SMSId.ToString());
            this.lstSMSInfo.Items[this.lstSMSInfo.Items.Count - 1].SubItems.Add(sms.Type.ToString());
            this.lstSMSInfo.Items[this.lstSMSInfo.Items.Count - 1].SubItems.Add(sms.ValidTime.ToString());
            // This format is copied into txtStartTime on selection and parsed again by
            // Convert.ToDateTime on Save.
            this.lstSMSInfo.Items[this.lstSMSInfo.Items.Count - 1].SubItems.Add(sms.BeginTime.ToString("yyyy-MM-dd HH:mm:ss"));
            this.lstSMSInfo.Items[this.lstSMSInfo.Items.Count - 1].SubItems.Add(sms.Content);
            this.lstSMSInfo.Items[this.lstSMSInfo.Items.Count - 1].SubItems.Add(sms.UserID);
            // Repaints once per row, because LoadAllSMS calls this method once for every record.
            this.lstSMSInfo.Refresh();
        }

        /// <summary>
        /// Changes the existing row in place, without re-reading the database, using the values of
        /// the model that was just saved.
        /// </summary>
        private void lstSMSUpdate(SMSModel sms)
        {
            // BeginInvoke queues the loop on the control's thread and returns at once. The closure
            // holds the sms reference, so the row shows the model's values as they are when the
            // delegate runs.
            this.BeginInvoke(new ThreadStart(() =>
            {
                foreach (ListViewItem item in this.lstSMSInfo.Items)
                {
                    // Rows are matched by the ID column, and only the first match is changed.
                    if (item.Text == sms.SMSId.ToString())
                    {
                        item.SubItems[1].Text = sms.Type.ToString();
                        item.SubItems[2].Text = sms.ValidTime.ToString();
                        item.SubItems[3].Text = sms.BeginTime.ToString("yyyy-MM-dd HH:mm:ss");
                        item.SubItems[4].Text = sms.Content;
                        item.SubItems[5].Text = sms.UserID;
                        break;
                    }
                    // Runs for each row checked before the match is found.
                    Application.DoEvents();
                }
                this.lstSMSInfo.Refresh();
            }));
        }

        private void lstSMSInfo_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The event also fires when the selection is cleared. With zero selected items the
            // edit fields keep their values.
            if (this.lstSMSInfo.SelectedItems.Count > 0)
            {
                this.txtSMSID.Text = this.lstSMSInfo.SelectedItems[0].SubItems[0].Text;
                // Reads the decimal text that lstSMSAddToList wrote from sms.Type. For example,
                // "254" becomes 0xfe and so index 1.
                int smsType = Convert.ToInt32(this.lstSMSInfo.SelectedItems[0].SubItems[1].Text);
                int typeIndex = 0;
                // This maps the stored type to a combo index: 0xfd goes to 0, 0xfe to 1, and any
                // other value to 2. btnSMSMngAdd_Click maps back to 0xfd, 0xfe or 0xff, so an
                // unknown type such as 0x10 is saved as 0xff.
                if (smsType == 0xfd)
                {
                    typeIndex = 0;
                }
                else if (smsType == 0xfe)
                {
                    typeIndex = 1;
                }
                else
                {
                    typeIndex = 2;
                }
                // Setting SelectedIndex raises cbSMSType_SelectedIndexChanged, which enables
                // txtUserID only for index 1, before the user ID is copied below.
                this.cbSMSType.SelectedIndex = typeIndex;
                this.txtValidMin.Text = this.lstSMSInfo.SelectedItems[0].SubItems[2].Text;
                this.txtStartTime.Text = this.lstSMSInfo.SelectedItems[0].SubItems[3].Text;
                this.txtSMSContent.Text = this.lstSMSInfo.SelectedItems[0].SubItems[4].Text;
                this.txtUserID.Text = this.lstSMSInfo.SelectedItems[0].SubItems[5].Text;
            }
        }

        /// <summary>
        /// Finds rows by comparing the ID column text with the model's SMSId written as a decimal
        /// string. Unlike lstSMSUpdate, the loop has no break.
        /// </summary>
        private void lstSMSInfoDel(SMSModel sms)
        {
            foreach (ListViewItem item in this.lstSMSInfo.Items)
            {
                if (string.Compare(item.SubItems[0].Text, sms.SMSId.ToString()) == 0)
                {
                    this.lstSMSInfo.Items.Remove(item);
                }
                Application.DoEvents();
            }
            this.lstSMSInfo.Refresh();
        }

        /// <summary>
        /// Fields are not zero-padded. For example, 12 July 2017 at 09:05:03 gives "2017-7-12
        /// 9:5:3".
        /// </summary>
        private string GetNowDateStr()
        {
            // str2 is empty, so each array adds the text so far, one number and one separator.
            string str = "";
            string str2 = "";
            // Each field reads DateTime.Now separately rather than from one snapshot.
            int year = DateTime.Now.Year;
            string[] textArray1 = new string[] { str, year.ToString(), "-", str2 };
            int month = DateTime.Now.Month;
            str = string.Concat(textArray1);
            string[] textArray2 = new string[] { str, month.ToString(), "-", str2 };
            // The variable year is reused for the day, hour, minute and second.
            year = DateTime.Now.Day;
            str = string.Concat(textArray2);
            string[] textArray3 = new string[] { str, year.ToString(), " ", str2 };
            year = DateTime.Now.Hour;
            str = string.Concat(textArray3);
            string[] textArray4 = new string[] { str, year.ToString(), ":", str2 };
            year = DateTime.Now.Minute;
            str = string.Concat(textArray4);
            string[] textArray5 = new string[] { str, year.ToString(), ":", str2 };
            str = string.Concat(textArray5);
            year = DateTime.Now.Second;
            return (str + year.ToString());
        }

        private void cbSMSType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Disabling first means every other index, including -1 after the items are cleared,
            // leaves the box disabled.
            this.txtUserID.Enabled = false;
            // Only index 1, which saves as 0xfe, enables the user ID box.
            if (this.cbSMSType.SelectedIndex == 1)
            {
                this.txtUserID.Enabled = true;
            }
        }

        private void btnSMSMngNew_Click(object sender, EventArgs e)
        {
            this.labSMSMsg.Visible = false;
            // Index 0 saves as 0xfd. Setting it also disables txtUserID through
            // cbSMSType_SelectedIndexChanged.
            this.cbSMSType.SelectedIndex = 0;
            // With the ID cleared, Save shows message 0 until a new ID is typed.
            this.txtSMSID.Text = string.Empty;
            // A new message defaults to 60 valid minutes.
            this.txtValidMin.Text = "60";
            this.txtStartTime.Text = this.GetNowDateStr();
            this.txtSMSContent.Text = string.Empty;
            this.txtUserID.Text = string.Empty;
        }

        private void btnSMSMngAdd_Click(object sender, EventArgs e)
        {
            this.labSMSMsg.Visible = false;
            // An ID made only of spaces counts as empty and shows message 0.
            if (this.txtSMSID.Text.Trim() == "")
            {
                this.SMSMessageShow(0);
            }
            else
            {
                // SMS ID is the lookup key. If no row exists, a fresh model goes down the Add
                // path.
                SMSModel model = SMSDal.Get(CommonClass.GetlistDatabaseName(this.cmb_DBID), Convert.ToInt32(this.txtSMSID.Text));
                if (model == null)
                {
                    model = new SMSModel();
                }
                // When nothing is chosen, SelectedIndex is -1, which falls to the else branch and
                // saves as 0xff.
                int selectedIndex = this.cbSMSType.SelectedIndex;
                int smsType = 0xfd;
                if (selectedIndex == 0)
                {
                    smsType = 0xfd;
                }
                else if (selectedIndex == 1)
                {
                    smsType = 0xfe;
                }
                else
                {
                    smsType = 0xff;
                }
                model.Type = smsType;
                // An existing model keeps its ID property, so the branch below updates it rather
                // than adding a new record.
                model.SMSId = Convert.ToInt32(this.txtSMSID.Text);
                model.BeginTime = Convert.ToDateTime(this.txtStartTime.Text.Trim());
                model.Content = this.txtSMSContent.Text.Trim();
                model.ValidTime = Convert.ToInt32(this.txtValidMin.Text.Trim());
                model.UserID = this.txtUserID.Text.Trim();
                // Only type 0xfe keeps a user ID, and it must not be empty. Every other type is
                // stored with an empty UserID.
                if (smsType == 0xfe)
                {
                    // Example: type Personal with an empty user ID box shows message 1 and writes
                    // nothing.
                    if (model.UserID == "")
                    {
                        this.SMSMessageShow(1);
                        return;
                    }
                }
                else
                {
                    model.UserID = "";
                }
                int num3 = 0;
                try
                {
                    // A model returned by SMSDal.Get is updated when its ID is nonzero. A new
                    // SMSModel is added.
                    if (model.ID == 0)
                    {
                        num3 = SMSDal.Add(CommonClass.GetlistDatabaseName(this.cmb_DBID), model);
                        // The list is changed only after the data layer call returns. An exception
                        // leaves the list untouched and shows message 4.
                        this.lstSMSAddToList(model);
                        this.SMSMessageShow(2);
                    }
                    else
                    {
                        num3 = SMSDal.Update(CommonClass.GetlistDatabaseName(this.cmb_DBID), model);
                        // lstSMSUpdate posts through BeginInvoke, so the row changes after this
                        // handler returns, later than message 3 appears.
                        this.lstSMSUpdate(model);
                        this.SMSMessageShow(3);
                    }
                }
                catch
                {
                    // Message 4 covers any exception from Add or Update. The model's fields have
                    // already been overwritten from the form by then.
                    this.SMSMessageShow(4);
                }
            }
        }

        private void btnSMSMngUpload_Click(object sender, EventArgs e)
        {
            this.labSMSMsg.Visible = false;
            // The device must exist in the chosen database before any command is queued.
            if (DeviceDal.Get(CommonClass.GetlistDatabaseName(this.cmb_DBID), CommonClass.GetDevSNCombo(this.cbSMSDevSn.Text.Trim())) == null)
            {
                this.SMSMessageShow(5);
            }
            else if (this.lstSMSInfo.SelectedItems.Count == 0)
            {
                // Here message 9 means no list row is selected. The same index is used again below
                // when DeviceCmdDal.Add returns a negative result.
                this.SMSMessageShow(9);
            }
            else
            {
                DeviceCmdModel model = new DeviceCmdModel {
                    DevSN = CommonClass.GetDevSNCombo(this.cbSMSDevSn.Text.Trim()),
                    CommitTime = DateTime.Now
                };
                // A list row must be selected. The command is built from that row's columns, not
                // from the edit fields, so unsaved edits are not sent.
                string smsId = this.lstSMSInfo.SelectedItems[0].SubItems[0].Text;
                string smsType = this.lstSMSInfo.SelectedItems[0].SubItems[1].Text;
                string validMin = this.lstSMSInfo.SelectedItems[0].SubItems[2].Text;
                string startTime = this.lstSMSInfo.SelectedItems[0].SubItems[3].Text;
                string content = this.lstSMSInfo.SelectedItems[0].SubItems[4].Text;
                string userId = this.lstSMSInfo.SelectedItems[0].SubItems[5].Text;
                // The fields are separated by tabs and TAG is the type in decimal. Example: "DATA
                // UPDATE SMS MSG=Welcome!\tTAG=253\tUID=1\tMIN=60\tStartTime=2015-02-28 11:48:00".
                model.Content = string.Format("DATA UPDATE SMS MSG={0}\tTAG={1}\tUID={2}\tMIN={3}\tStartTime={4}", new object[] { content, smsType, smsId, validMin, startTime });
                // An exception from either Add leaves the status label as it was. It stays hidden
                // unless message 6 was already shown.
                try
                {
                    // A result of zero or more counts as queued.
                    if (DeviceCmdDal.Add(CommonClass.GetlistDatabaseName(this.cmb_DBID), model) >= 0)
                    {
                        this.SMSMessageShow(6);
                        // The type 0xfe (254) also needs a second command that ties the user PIN
                        // to this message UID. It reuses the same model, so DevSN and CommitTime
                        // stay the same and only Content changes. The result of the second Add is
                        // not checked.
                        if (Convert.ToInt32(smsType) == 0xfe)
                        {
                            model.Content = string.Format("DATA UPDATE USER_SMS PIN={0}\tUID={1}", userId, smsId);
                            DeviceCmdDal.Add(CommonClass.GetlistDatabaseName(this.cmb_DBID), model);
                            // Message 7 replaces message 6 straight away, so only 7 or 8 stays
                            // visible.
                            this.SMSMessageShow(7);
                        }
                        else
                        {
                            this.SMSMessageShow(8);
                        }
                    }
                    else
                    {
                        this.SMSMessageShow(9);
                    }
                }
                catch
                {
                }
            }
        }

        private void btnSMSMngRemove_Click(object sender, EventArgs e)
        {
            this.labSMSMsg.Visible = false;
            // This test compares the raw text without Trim.
            if (this.txtSMSID.Text == "")
            {
                this.SMSMessageShow(0);
            }
            else
            {
                // The record is looked up first so that a missing ID shows message 10 instead of
                // calling Delete.
                SMSModel sms = SMSDal.Get(CommonClass.GetlistDatabaseName(this.cmb_DBID), Convert.ToInt32(this.txtSMSID.Text));
                if (sms == null)
                {
                    this.SMSMessageShow(10);
                }
                else
                {
                    // Delete takes IDs as strings, and a count above zero means the row was
                    // removed.
                    List<string> list = new List<string>();
                    // The ID is passed exactly as typed, not as sms.SMSId.
                    list.Add(this.txtSMSID.Text);
                    if (SMSDal.Delete(CommonClass.GetlistDatabaseName(this.cmb_DBID), list) > 0)
                    {
                        // The list row is removed only after the database delete succeeds.
                        this.lstSMSInfoDel(sms);
                        this.SMSMessageShow(11);
                    }
                    else
                    {
                        this.SMSMessageShow(12);
                    }
                }
            }
        }

        /// <summary>
        /// Clicking the red asterisk reloads the database list.
        /// </summary>
        private void label7_Click(object sender, EventArgs e)
        {
            // Only the database combo is refilled here. The message list keeps the rows it already
            // shows.
            CommonClass.listDataFillDatabase("", ref this.cmb_DBID, true, "");
        }

        /// <summary>
        /// Releases the container built in InitializeComponent, which owns iSMSMngImg, then lets
        /// the base control dispose itself and its child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout. panel1 is docked right and holds the database combo, edit fields,
        /// device combo, buttons and status label, and panel2 fills the rest with the list.
        /// Designer defaults such as ID 1, 60 minutes and the content Welcome! stay until a row is
        /// picked or Add is clicked. Each button takes its icon by index from iSMSMngImg, whose
        /// image stream comes from the resource file.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SMSMngTab));
            this.labUserID = new Label();
            this.labStartTime = new Label();
            this.labValidTime = new Label();
            this.labSMSId = new Label();
            this.labSmsType = new Label();
            this.labSMSContent = new Label();
            this.cbSMSType = new ComboBox();
            this.txtUserID = new TextBox();
            this.txtStartTime = new TextBox();
            this.txtValidMin = new TextBox();
            this.txtSMSID = new TextBox();
            this.txtSMSContent = new TextBox();
            this.lstSMSInfo = new ListView();
            this.colSMSId = new ColumnHeader();
            this.colSMSType = new ColumnHeader();
            this.colValidTime = new ColumnHeader();
            this.colStartTime = new ColumnHeader();
            this.colContent = new ColumnHeader();
            this.colUserID = new ColumnHeader();
            this.cbSMSDevSn = new ComboBox();
            this.labDeviceSel = new Label();
            this.labSMSMsg = new Label();
            this.btnSMSMngUpload = new Button();
            this.iSMSMngImg = new ImageList(this.components);
            this.btnSMSMngRemove = new Button();
            this.btnSMSMngAdd = new Button();
            this.btnSMSMngNew = new Button();
            this.panel1 = new Panel();
            this.label7 = new Label();
            this.cmb_DBID = new ComboBox();
            this.label15 = new Label();
            this.panel2 = new Panel();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            base.SuspendLayout();
            this.labUserID.AutoSize = true;
            this.labUserID.Location = new Point(8, 0xe9);
            this.labUserID.Name = "labUserID";
            this.labUserID.Size = new Size(0x2f, 13);
            this.labUserID.TabIndex = 12;
            this.labUserID.Text = "User ID:";
            this.labStartTime.AutoSize = true;
            this.labStartTime.Location = new Point(9, 0x88);
            this.labStartTime.Name = "labStartTime";
            this.labStartTime.Size = new Size(60, 13);
            this.labStartTime.TabIndex = 11;
            this.labStartTime.Text = "Start Time:";
            this.labValidTime.AutoSize = true;
            this.labValidTime.Location = new Point(9, 0x68);
            this.labValidTime.Name = "labValidTime";
            this.labValidTime.Size = new Size(0x49, 13);
            this.labValidTime.TabIndex = 10;
            this.labValidTime.Text = "Valid Minutes:";
            this.labSMSId.AutoSize = true;
            this.labSMSId.Location = new Point(9, 0x47);
            this.labSMSId.Name = "labSMSId";
            this.labSMSId.Size = new Size(0x2d, 13);
            this.labSMSId.TabIndex = 9;
            this.labSMSId.Text = "SMS ID:";
            this.labSmsType.AutoSize = true;
            this.labSmsType.Location = new Point(9, 0x27);
            this.labSmsType.Name = "labSmsType";
            this.labSmsType.Size = new Size(0x3a, 13);
            this.labSmsType.TabIndex = 8;
            this.labSmsType.Text = "SMS Type:";
            this.labSMSContent.AutoSize = true;
            this.labSMSContent.Location = new Point(9, 170);
            this.labSMSContent.Name = "labSMSContent";
            this.labSMSContent.Size = new Size(0x49, 13);
            this.labSMSContent.TabIndex = 7;
            this.labSMSContent.Text = "SMS Content:";
            this.cbSMSType.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbSMSType.FormattingEnabled = true;
            this.cbSMSType.Items.AddRange(new object[] { "Public", "Personal", "Reserve" });
            this.cbSMSType.Location = new Point(100, 0x21);
            this.cbSMSType.Name = "cbSMSType";
            this.cbSMSType.Size = new Size(0xbb, 0x15);
            this.cbSMSType.TabIndex = 5;
            this.cbSMSType.SelectedIndexChanged += new EventHandler(this.cbSMSType_SelectedIndexChanged);
            this.txtUserID.Location = new Point(0x63, 0xe5);
            this.txtUserID.Name = "txtUserID";
            this.txtUserID.Size = new Size(0xbb, 20);
            this.txtUserID.TabIndex = 4;
            this.txtUserID.Text = "1";
            this.txtStartTime.Location = new Point(100, 0x83);
            this.txtStartTime.Name = "txtStartTime";
            this.txtStartTime.Size = new Size(0xbb, 20);
            this.txtStartTime.TabIndex = 3;
            this.txtStartTime.Text = "2015-02-28 11:48:00";
            this.txtValidMin.Location = new Point(100, 0x62);
            this.txtValidMin.Name = "txtValidMin";
            this.txtValidMin.Size = new Size(0xbb, 20);
            this.txtValidMin.TabIndex = 2;
            this.txtValidMin.Text = "60";
            this.txtSMSID.Location = new Point(100, 0x42);
            this.txtSMSID.Name = "txtSMSID";
            this.txtSMSID.Size = new Size(0xbb, 20);
            this.txtSMSID.TabIndex = 1;
            this.txtSMSID.Text = "1";
            this.txtSMSContent.Location = new Point(100, 0xa4);
            this.txtSMSContent.Multiline = true;
            this.txtSMSContent.Name = "txtSMSContent";
            this.txtSMSContent.Size = new Size(0xbb, 60);
            this.txtSMSContent.TabIndex = 0;
            this.txtSMSContent.Text = "Welcome!";
            this.lstSMSInfo.Columns.AddRange(new ColumnHeader[] { this.colSMSId, this.colSMSType, this.colValidTime, this.colStartTime, this.colContent, this.colUserID });
            this.lstSMSInfo.Dock = DockStyle.Fill;
            this.lstSMSInfo.FullRowSelect = true;
            this.lstSMSInfo.Location = new Point(0, 0);
            this.lstSMSInfo.Name = "lstSMSInfo";
            this.lstSMSInfo.Size = new Size(570, 0x17b);
            this.lstSMSInfo.TabIndex = 14;
            this.lstSMSInfo.UseCompatibleStateImageBehavior = false;
            this.lstSMSInfo.View = View.Details;
            this.lstSMSInfo.SelectedIndexChanged += new EventHandler(this.lstSMSInfo_SelectedIndexChanged);
            this.colSMSId.Text = "ID";
            this.colSMSId.Width = 40;
            this.colSMSType.Text = "Type";
            this.colSMSType.Width = 40;
            this.colValidTime.Text = "Valid(M)";
            this.colStartTime.Text = "StartTime";
            this.colStartTime.Width = 130;
            this.colContent.Text = "Content";
            this.colContent.Width = 0x7d;
            this.colUserID.Text = "UserID";
            this.colUserID.Width = 0x37;
            this.cbSMSDevSn.FormattingEnabled = true;
            this.cbSMSDevSn.Location = new Point(0x63, 0xff);
            this.cbSMSDevSn.Name = "cbSMSDevSn";
            this.cbSMSDevSn.Size = new Size(0xbb, 0x15);
            this.cbSMSDevSn.TabIndex = 0x19;
            this.cbSMSDevSn.DropDown += new EventHandler(this.cbSMSDevSn_DropDown);
            this.labDeviceSel.AutoSize = true;
            this.labDeviceSel.Location = new Point(8, 0x103);
            this.labDeviceSel.Name = "labDeviceSel";
            this.labDeviceSel.Size = new Size(0x27, 13);
            this.labDeviceSel.TabIndex = 0x18;
            this.labDeviceSel.Text = "Device";
            this.labSMSMsg.AutoSize = true;
            this.labSMSMsg.ForeColor = Color.Red;
            this.labSMSMsg.Location = new Point(2, 0x145);
            this.labSMSMsg.Name = "labSMSMsg";
            this.labSMSMsg.Size = new Size(0x19, 13);
            this.labSMSMsg.TabIndex = 0x20;
            this.labSMSMsg.Text = "___";
            this.btnSMSMngUpload.BackColor = Color.Transparent;
            this.btnSMSMngUpload.FlatAppearance.BorderColor = Color.White;
            this.btnSMSMngUpload.FlatStyle = FlatStyle.Flat;
            this.btnSMSMngUpload.ImageIndex = 3;
            this.btnSMSMngUpload.ImageList = this.iSMSMngImg;
            this.btnSMSMngUpload.Location = new Point(0x9d, 0x11a);
            this.btnSMSMngUpload.Name = "btnSMSMngUpload";
            this.btnSMSMngUpload.Size = new Size(70, 0x21);
            this.btnSMSMngUpload.TabIndex = 0x1f;
            this.btnSMSMngUpload.Text = "upload";
            this.btnSMSMngUpload.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnSMSMngUpload.UseVisualStyleBackColor = true;
            this.btnSMSMngUpload.Click += new EventHandler(this.btnSMSMngUpload_Click);
            this.iSMSMngImg.ImageStream = (ImageListStreamer) resources.GetObject("iSMSMngImg.ImageStream");
            this.iSMSMngImg.TransparentColor = Color.Transparent;
            this.iSMSMngImg.Images.SetKeyName(0, "add.png");
            this.iSMSMngImg.Images.SetKeyName(1, "delete.png");
            this.iSMSMngImg.Images.SetKeyName(2, "save.png");
            this.iSMSMngImg.Images.SetKeyName(3, "Upload.png");
            this.btnSMSMngRemove.BackColor = Color.Transparent;
            this.btnSMSMngRemove.FlatAppearance.BorderColor = Color.White;
            this.btnSMSMngRemove.FlatStyle = FlatStyle.Flat;
            this.btnSMSMngRemove.ImageIndex = 1;
            this.btnSMSMngRemove.ImageList = this.iSMSMngImg;
            this.btnSMSMngRemove.Location = new Point(0xeb, 0x11a);
            this.btnSMSMngRemove.Name = "btnSMSMngRemove";
            this.btnSMSMngRemove.Size = new Size(70, 0x21);
            this.btnSMSMngRemove.TabIndex = 0x1e;
            this.btnSMSMngRemove.Text = "Delete";
            this.btnSMSMngRemove.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnSMSMngRemove.UseVisualStyleBackColor = true;
            this.btnSMSMngRemove.Click += new EventHandler(this.btnSMSMngRemove_Click);
            this.btnSMSMngAdd.FlatAppearance.BorderColor = Color.White;
            this.btnSMSMngAdd.FlatStyle = FlatStyle.Flat;
            this.btnSMSMngAdd.ImageIndex = 2;
            this.btnSMSMngAdd.ImageList = this.iSMSMngImg;
            this.btnSMSMngAdd.Location = new Point(0x4f, 0x11a);
            this.btnSMSMngAdd.Name = "btnSMSMngAdd";
            this.btnSMSMngAdd.Size = new Size(70, 0x21);
            this.btnSMSMngAdd.TabIndex = 0x1d;
            this.btnSMSMngAdd.Text = "Save";
            this.btnSMSMngAdd.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnSMSMngAdd.UseVisualStyleBackColor = true;
            this.btnSMSMngAdd.Click += new EventHandler(this.btnSMSMngAdd_Click);
            this.btnSMSMngNew.BackColor = Color.Transparent;
            this.btnSMSMngNew.FlatAppearance.BorderColor = Color.White;
            this.btnSMSMngNew.FlatStyle = FlatStyle.Flat;
            this.btnSMSMngNew.ImageIndex = 0;
            this.btnSMSMngNew.ImageList = this.iSMSMngImg;
            this.btnSMSMngNew.Location = new Point(6, 0x11a);
            this.btnSMSMngNew.Name = "btnSMSMngNew";
            this.btnSMSMngNew.Size = new Size(70, 0x21);
            this.btnSMSMngNew.TabIndex = 0x1c;
            this.btnSMSMngNew.Text = "Add";
            this.btnSMSMngNew.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnSMSMngNew.UseVisualStyleBackColor = true;
            this.btnSMSMngNew.Click += new EventHandler(this.btnSMSMngNew_Click);
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.cmb_DBID);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Controls.Add(this.labSmsType);
            this.panel1.Controls.Add(this.labSMSMsg);
            this.panel1.Controls.Add(this.txtSMSID);
            this.panel1.Controls.Add(this.btnSMSMngUpload);
            this.panel1.Controls.Add(this.txtValidMin);
            this.panel1.Controls.Add(this.btnSMSMngRemove);
            this.panel1.Controls.Add(this.labSMSId);
            this.panel1.Controls.Add(this.btnSMSMngAdd);
            this.panel1.Controls.Add(this.cbSMSType);
            this.panel1.Controls.Add(this.btnSMSMngNew);
            this.panel1.Controls.Add(this.labValidTime);
            this.panel1.Controls.Add(this.cbSMSDevSn);
            this.panel1.Controls.Add(this.txtStartTime);
            this.panel1.Controls.Add(this.labDeviceSel);
            this.panel1.Controls.Add(this.labStartTime);
            this.panel1.Controls.Add(this.labSMSContent);
            this.panel1.Controls.Add(this.txtSMSContent);
            this.panel1.Controls.Add(this.txtUserID);
            this.panel1.Controls.Add(this.labUserID);
            this.panel1.Dock = DockStyle.Right;
            this.panel1.Location = new Point(570, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new Size(0x139, 0x17b);
            this.panel1.TabIndex = 0x21;
            this.label7.AutoSize = true;
            this.label7.ForeColor = Color.Red;
            this.label7.Location = new Point(290, 9);
            this.label7.Name = "label7";
            this.label7.Size = new Size(13, 13);
            this.label7.TabIndex = 15;
            this.label7.Text = "*";
            this.label7.Click += new EventHandler(this.label7_Click);
            this.cmb_DBID.FormattingEnabled = true;
            this.cmb_DBID.Location = new Point(100, 6);
            this.cmb_DBID.Name = "cmb_DBID";
            this.cmb_DBID.Size = new Size(0xbb, 0x15);
            this.cmb_DBID.TabIndex = 0x9e;
            this.label15.AutoSize = true;
            this.label15.Location = new Point(9, 9);
            this.label15.Name = "label15";
            this.label15.Size = new Size(60, 13);
            this.label15.TabIndex = 0x9d;
            this.label15.Text = "Database :";
            this.panel2.Controls.Add(this.lstSMSInfo);
            this.panel2.Dock = DockStyle.Fill;
            this.panel2.Location = new Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new Size(570, 0x17b);
            this.panel2.TabIndex = 0x22;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.panel2);
            base.Controls.Add(this.panel1);
            base.Name = "SMSMngTab";
            base.Size = new Size(0x373, 0x17b);
            base.Load += new EventHandler(this.SMSMngTab_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            base.ResumeLayout(false);
        }
    }
}
