/*
 * Shows terminal operation-log records from the database picked in cmb_DBID in a list view, with a
 * side panel of filters and buttons. On Load the time boxes are set to today's full range and the
 * serial drop-down is filled, and each later opening of that drop-down fills it again from the
 * selected database. Both load buttons run a Dal query, clear the list, and pass each record to
 * AddNewOpLogToListview, while FetchDataStart, FetchDataUpdate and FetchDataEnd keep a running
 * count in labMsg. AddNewOpLogToListview is public, and callers that omit its flag are skipped
 * while the online view is paused. LoadLng relabels columns and buttons from a language file and
 * stores the blank-range warning that the period search uses.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SelsaVio.NewControl
{
    /// <summary>
    /// Panel that lists terminal operation logs from a chosen database. It shows either all logs or
    /// those within a time range, optionally for one terminal serial.
    /// </summary>
    public class OpLogMngTab : UserControl
    {
        /// <summary>
        /// Row counter shared by the three FetchData methods. Only FetchDataStart and
        /// FetchDataUpdate write it, and it is read only to build label text. It is a double, but
        /// ToString prints whole values with no decimal part, so the label shows "3" and not "3.0".
        /// </summary>
        private double stcount;
        private string dbName;
        private ListView lvOplog;
        private ColumnHeader colIndex;
        private ColumnHeader colOperator;
        private ColumnHeader colOptype;
        private ColumnHeader colOptime;
        private ColumnHeader colObj1;
        private ColumnHeader colObj2;
        private ColumnHeader colObj3;
        private ColumnHeader colObj4;
        private Button btnClearOpLog;
        private Button btnGetAllOplog;
        private Button btnGetPeriodLog;
        private TextBox txtEndtimeOplog;
        private TextBox txtStarttimeOplog;
        private Label labStarttimeOplog;
        private Label labEndtimeOplog;
        private Label labMsg;
        /// <summary>
        /// Holds its initial value until LoadLng runs, and btnGetPeriodLog_Click shows whatever it
        /// holds at that moment.
        /// </summary>
        private string labMsgText = "";
        private Label labOpSN;
        /// <summary>
        /// The typed or chosen text is trimmed and passed through Dal.CommonClass.GetDevSNCombo to
        /// get the serial used by the period query.
        /// </summary>
        private ComboBox cboOpSN;
        private ColumnHeader colOpSN;
        private Panel panel1;
        private Panel panel2;
        /// <summary>
        /// Each query and each serial refill reads the current database from this combo through
        /// GetlistDatabaseName, so picking another entry takes effect on the next load with no
        /// other step.
        /// </summary>
        private ComboBox cmb_DBID;
        private Label label15;
        private Label label7;
        private IContainer components;

        public OpLogMngTab()
        {
            this.stcount = 0.0;
            this.dbName = "";
            this.labMsgText = "";
            this.components = null;
            // Must run before the database fill below, because it creates cmb_DBID, which that
            // fill receives by ref.
            this.InitializeComponent();
            // The database list is filled once here. Clicking the red asterisk fills it again.
            Dal.CommonClass.listDataFillDatabase("", ref this.cmb_DBID, true, "");
        }
        /// <summary>
        /// stcount counts the rows added in the current load. It is reset here so each load reports
        /// its own total.
        /// </summary>
        private void FetchDataStart()
        {
            this.stcount = 0.0;
            this.labMsg.Visible = true;
            this.labMsg.Text = "Please Wait getting data";
        }

        private void FetchDataUpdate()
        {
            this.labMsg.Visible = true;
            ++this.stcount;
            // The count is appended with no separator. After three rows the label reads "Please
            // Wait getting data3".
            this.labMsg.Text = "Please Wait getting data" + this.stcount.ToString();
        }

        private void FetchDataEnd()
        {
            this.labMsg.Visible = true;
            // After the loop the label shows the final count, so twelve rows give "Getting data
            // Done12" and an empty result gives "Getting data Done0".
            this.labMsg.Text = "Getting data Done" + this.stcount.ToString();
        }

        public void LoadLng(string langPath)
        {
            try
            {
                // The path is built from the process working directory, not the executable's
                // folder, so a relative langPath resolves against wherever the process was
                // started.
                Dal.Ini ini = new Dal.Ini(System.IO.Directory.GetCurrentDirectory() + "/" + langPath);
                // Columns are addressed by position, so indexes 0 to 8 must follow the column
                // order given to Columns.AddRange.
                this.lvOplog.Columns[0].Text = ini.Read("OpLog Manage", "colIndex");
                this.lvOplog.Columns[1].Text = ini.Read("OpLog Manage", "colOperator");
                this.lvOplog.Columns[2].Text = ini.Read("OpLog Manage", "colOptype");
                this.lvOplog.Columns[3].Text = ini.Read("OpLog Manage", "colOptime");
                this.lvOplog.Columns[4].Text = ini.Read("OpLog Manage", "colObj1");
                this.lvOplog.Columns[5].Text = ini.Read("OpLog Manage", "colObj2");
                this.lvOplog.Columns[6].Text = ini.Read("OpLog Manage", "colObj3");
                this.lvOplog.Columns[7].Text = ini.Read("OpLog Manage", "colObj4");
                this.lvOplog.Columns[8].Text = ini.Read("OpLog Manage", "colOpSN");
                this.labOpSN.Text = ini.Read("OpLog Manage", "labOpSN");
                this.labStarttimeOplog.Text = ini.Read("OpLog Manage", "labStarttimeOplog");
                this.labEndtimeOplog.Text = ini.Read("OpLog Manage", "labEndtimeOplog");
                // This value is not set on a control. It is kept for btnGetPeriodLog_Click to show
                // when a time bound is blank.
                this.labMsgText = ini.Read("OpLog Manage", "labMsgOplog1");
                this.btnClearOpLog.Text = ini.Read("OpLog Manage", "btnClearOpLog");
                this.btnGetAllOplog.Text = ini.Read("OpLog Manage", "btnGetAllOplog");
                this.btnGetPeriodLog.Text = ini.Read("OpLog Manage", "btnGetPeriodLog");
            }
            catch (Exception ex)
            {
                // If reading fails partway, the texts already assigned keep their new values and
                // the rest keep their previous ones.
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Also called directly from LoadDefaultData during Load, so the list is already filled
        /// before the first drop-down opens.
        /// </summary>
        private void GetAllDevSNToCmbo(object sender, EventArgs e)
        {
            // The serial list is rebuilt from the selected database each time the drop-down opens,
            // so a change of database shows up on the next open.
            Dal.CommonClass.FillAllDevSNToCmbo(Dal.CommonClass.GetlistDatabaseName(cmb_DBID), ref this.cboOpSN);
        }
        /// <summary>
        /// Flag 1 gives the start of today and flag 2 gives the end of today. Any other flag gives
        /// a fixed literal. Month and day are not zero-padded, so month 3, day 5 produces "-3-5",
        /// not "-03-05".
        /// </summary>
        private string GetNowDateStr(int flag)
        {
            string str = "";
            int num1 = 1;
            int num2 = 2;
            int year = DateTime.Now.Year;
            int month = DateTime.Now.Month;
            int day = DateTime.Now.Day;
            if (flag == num1)
                str = year.ToString() + "-" + month.ToString() + "-" + day.ToString() + " 00:00:00";
            else if (flag == num2)
                str = year.ToString() + "-" + month.ToString() + "-" + day.ToString() + " 23:59:59";
            else
                str = "2015-02-03 00:00:00";
            // The result uses DateTime.Now, which is local machine time. For flag 2 on day 7 of
            // month 11, the tail of the string is "-11-7 23:59:59".
            return str;
        }

        private void LoadDefaultData(object sender, EventArgs e)
        {
            // These values must match num1 and num2 in GetNowDateStr. Any other value would put
            // the fixed fallback string into the box.
            int flag1 = 1;
            int flag2 = 2;
            this.txtStarttimeOplog.Text = this.GetNowDateStr(flag1);
            this.txtEndtimeOplog.Text = this.GetNowDateStr(flag2);
            // Passes on Load's sender and e, which GetAllDevSNToCmbo does not use.
            this.GetAllDevSNToCmbo(sender, e);
        }

        /// <summary>
        /// Fills the time boxes with today's full range and loads the serial list, replacing the
        /// designer defaults.
        /// </summary>
        private void OplogManageTab_Load(object sender, EventArgs e)
        {
            this.LoadDefaultData(sender, e);
            Control.CheckForIllegalCrossThreadCalls = false;
        }

        /// <summary>
        /// Each call appends one row at the bottom of the list. No check is made for a record that
        /// is already shown, so only clearing the list first, as the load buttons do, prevents
        /// repeats.
        /// </summary>
        public void AddNewOpLogToListview(Model.OpLogModel oplog, bool userRequested = false)
        {
            // Rows pushed from the live feed are dropped while the online view is paused. Both
            // load buttons pass true, so rows the user asks for are always added, even when
            // paused.
            if (Dal.CommonClass.gConnRec.IsPausedOnlineview && !userRequested)
                return;
            // The index column is a 1-based count of the rows now shown, not a stored id. It
            // starts again at 1 after the list is cleared.
            this.lvOplog.Items.Add((this.lvOplog.Items.Count + 1).ToString());
            // Sub-items must be added in the same order as the columns in InitializeComponent.
            // Each Add fills the next column to the right.
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.Operator);
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(this.GetOpTypeStr(oplog.OpType));
            // The time column is day-first with a 24-hour clock, which is a different layout from
            // the year-first text in the time boxes. In this custom format the slash becomes the
            // current culture's date separator, so a record at 14:05:09 on day 5 of month 3 shows
            // as "05/03/yyyy 14:05:09" only where that separator is "/".
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.OpTime.ToString("dd/MM/yyyy HH:mm:ss"));
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.Obj1);
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.Obj2);
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.Obj3);
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.Obj4);
            // DeviceID fills the last column, which is headed SN.
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.DeviceID);
        }

        /// <summary>
        /// Codes are compared as exact strings, so "07" would not match "7". Any unmatched code is
        /// shown as its raw value.
        /// </summary>
        private string GetOpTypeStr(string optype)
        {
            string str = "";
            // Each code from 0 to 32 maps to a fixed English label. These labels are not read from
            // the language file that LoadLng uses, so they stay in English after relabeling.
            switch (optype)
            {
                case "0":
                    str = "Power ON Device";
                    break;
                case "1":
                    str = "Power OFF Device";
                    break;
                case "2":
                    str = "Fail Verification";
                    break;
                case "3":
                    str = "Generate an Alarm";
                    break;
                case "4":
                    str = "Enter Menu";
                    break;
                case "5":
                    str = "Modify Configuration";
                    break;
                case "6":
                    str = "Enroll FingerPrint";
                    break;
                case "7":
                    str = "Enroll Password";
                    break;
                case "8":
                    str = "Enroll HID Card";
                    break;
                case "9":
                    str = "Delete one User";
                    break;
                case "10":
                    str = "Delete FingerPrint";
                    break;
                case "11":
                    str = "Delete Password";
                    break;
                case "12":
                    str = "Delete RF Card";
                    break;
                case "13":
                    str = "Purge Data";
                    break;
                case "14":
                    str = "Create MF Card";
                    break;
                case "15":
                    str = "Enroll MF Card";
                    break;
                case "16":
                    str = "Register MF Card";
                    break;
                case "17":
                    str = "Delete MF Card";
                    break;
                case "18":
                    str = "Clean MF Card";
                    break;
                case "19":
                    str = "Copy Data to Card";
                    break;
                case "20":
                    str = "Copy C. D. to Device";
                    break;
                case "21":
                    str = "Set New Time";
                    break;
                case "22":
                    str = "Factory Setting";
                    break;
                case "23":
                    str = "Delete Att. Records";
                    break;
                case "24":
                    str = "Clean Admin. Privilege";
                    break;
                case "25":
                    str = "Modify Group Settings";
                    break;
                case "26":
                    str = "Modify User AC Settings";
                    break;
                case "27":
                    str = "Modify Time Zone";
                    break;
                case "28":
                    str = "Modify Unlock Settings";
                    break;
                case "29":
                    str = "Open Door Lock";
                    break;
                case "30":
                    str = "Enroll one User";
                    break;
                case "31":
                    str = "Modify FP Template";
                    break;
                case "32":
                    str = "Duress Alarm";
                    break;
                default:
                    str = optype;
                    break;
            }
            return str;
        }

        private void btnGetAllOplog_Click(object sender, EventArgs e)
        {
            this.FetchDataStart();
            try
            {
                // The whole result is held in memory before any row is added. Only the database
                // choice narrows this query; the serial and time boxes are ignored.
                List<Model.OpLogModel> allLogs = Dal.OpLogDal.Get(Dal.CommonClass.GetlistDatabaseName(cmb_DBID));
                int index = 0;
                // The list is cleared only after the query returns. If the query throws, the rows
                // already shown stay in place.
                this.lvOplog.Items.Clear();
                // With an empty result the loop is skipped and the list is left empty after the
                // Clear above.
                for (index = 0; index < allLogs.Count; ++index)
                {
                    this.FetchDataUpdate();
                    this.AddNewOpLogToListview(allLogs[index], true);
                    // The loop runs on the UI thread. Pumping messages here lets the progress
                    // label repaint and the window respond while rows are added.
                    Application.DoEvents();
                    Application.DoEvents();
                }
                // Reached only on success. If the query or a row add throws, the label keeps its
                // last "Please Wait" text and the count stops where it was.
                this.FetchDataEnd();
            }
            catch (Exception ex)
            {
                // The full exception text, including the stack trace, is shown.
                MessageBox.Show("Load Oplog info error:" + ex.ToString());
            }
        }

        private void btnGetPeriodLog_Click(object sender, EventArgs e)
        {
            // Runs before the blank check, so a rejected request still resets the counter, and the
            // message it sets is then replaced by the warning.
            this.FetchDataStart();
            string lowerstr = "";
            string upperstr = "";
            string sn = "";
            // Both time bounds must be non-blank, or the warning text read from the language file
            // is shown and nothing is queried. The bounds go to the query as typed, after
            // trimming.
            if (this.txtStarttimeOplog.Text.Trim() != "" && this.txtEndtimeOplog.Text.Trim() != "")
            {
                lowerstr = this.txtStarttimeOplog.Text.Trim();
                upperstr = this.txtEndtimeOplog.Text.Trim();
                // The serial is resolved only once both bounds are present. Empty combo text is
                // trimmed and handed to GetDevSNCombo unchanged.
                sn = Dal.CommonClass.GetDevSNCombo(this.cboOpSN.Text.Trim());
            }
            else
            {
                this.labMsg.Visible = true;
                this.labMsg.Text = this.labMsgText;
                return;
            }
            try
            {
                // Unlike the all-logs path, this query takes both bounds and the resolved serial
                // along with the database name.
                List<Model.OpLogModel> period = Dal.OpLogDal.GetOplogByTime(Dal.CommonClass.GetlistDatabaseName(cmb_DBID), lowerstr, upperstr, sn);
                int index = 0;
                // As in the all-logs path, the list is cleared only after the query returns, so a
                // failed query leaves the previous rows on screen.
                this.lvOplog.Items.Clear();
                for (index = 0; index < period.Count; ++index)
                {
                    this.FetchDataUpdate();
                    this.AddNewOpLogToListview(period[index], true);
                    Application.DoEvents();
                    Application.DoEvents();
                }
                this.FetchDataEnd();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load Oplog info error:" + ex.ToString());
            }
        }

        private void btnClearOpLog_Click(object sender, EventArgs e)
        {
            // Only the rows on screen are removed. The database is untouched, and stcount and
            // labMsg keep their current values until the next load.
            this.lvOplog.Items.Clear();
        }

        private void label7_ClientSizeChanged(object sender, EventArgs e) { }

        /// <summary>
        /// The red asterisk works as a refresh for the database list. It repeats the constructor's
        /// fill with the same arguments.
        /// </summary>
        private void label7_Click(object sender, EventArgs e)
        {
            Dal.CommonClass.listDataFillDatabase("", ref this.cmb_DBID, true, "");
        }

        /// <summary>
        /// The designer container is disposed only when disposing is true, and base.Dispose
        /// releases the child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
                this.components.Dispose();
            base.Dispose(disposing);
        }
        /// <summary>
        /// Builds the layout. panel1 docks to the right with the filters and buttons, and panel2
        /// fills the remaining space with the list. It also wires Load, the three buttons, the
        /// serial drop-down and the asterisk label. The default texts in the time boxes are
        /// replaced during Load by LoadDefaultData.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvOplog = new ListView();
            this.colIndex = new ColumnHeader();
            this.colOperator = new ColumnHeader();
            this.colOptype = new ColumnHeader();
            this.colOptime = new ColumnHeader();
            this.colObj1 = new ColumnHeader();
            this.colObj2 = new ColumnHeader();
            this.colObj3 = new ColumnHeader();
            this.colObj4 = new ColumnHeader();
            this.colOpSN = new ColumnHeader();
            this.btnClearOpLog = new Button();
            this.btnGetAllOplog = new Button();
            this.btnGetPeriodLog = new Button();
            this.txtEndtimeOplog = new TextBox();
            this.txtStarttimeOplog = new TextBox();
            this.labStarttimeOplog = new Label();
            this.labEndtimeOplog = new Label();
            this.labMsg = new Label();
            this.labOpSN = new Label();
            this.cboOpSN = new ComboBox();
            this.panel1 = new Panel();
            this.label7 = new Label();
            this.cmb_DBID = new ComboBox();
            this.label15 = new Label();
            this.panel2 = new Panel();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            this.lvOplog.Columns.AddRange(new ColumnHeader[9]
      {
        this.colIndex,
        this.colOperator,
        this.colOptype,
        this.colOptime,
        this.colObj1,
        this.colObj2,
        this.colObj3,
        this.colObj4,
        this.colOpSN
      });
            this.lvOplog.Dock = DockStyle.Fill;
            this.lvOplog.FullRowSelect = true;
            this.lvOplog.Location = new Point(0, 0);
            this.lvOplog.Name = "lvOplog";
            this.lvOplog.Size = new Size(676, 379);
            this.lvOplog.TabIndex = 1;
            this.lvOplog.UseCompatibleStateImageBehavior = false;
            this.lvOplog.View = View.Details;
            this.colIndex.Text = "Index";
            this.colIndex.Width = 45;
            this.colOperator.Text = "Admin";
            this.colOptype.Text = "Optype";
            this.colOptype.Width = 55;
            this.colOptime.Text = "Time";
            this.colOptime.Width = 130;
            this.colObj1.Text = "Param1";
            this.colObj1.Width = 50;
            this.colObj2.Text = "Param2";
            this.colObj2.Width = 50;
            this.colObj3.Text = "Param3";
            this.colObj3.Width = 50;
            this.colObj4.Text = "Param4";
            this.colObj4.Width = 50;
            this.colOpSN.Text = "SN";
            this.colOpSN.Width = 90;
            this.btnClearOpLog.Location = new Point(24, 252);
            this.btnClearOpLog.Name = "btnClearOpLog";
            this.btnClearOpLog.Size = new Size(158, 25);
            this.btnClearOpLog.TabIndex = 4;
            this.btnClearOpLog.Text = "Clear List Data";
            this.btnClearOpLog.UseVisualStyleBackColor = true;
            this.btnClearOpLog.Click += new EventHandler(this.btnClearOpLog_Click);
            this.btnGetAllOplog.Location = new Point(24, 220);
            this.btnGetAllOplog.Name = "btnGetAllOplog";
            this.btnGetAllOplog.Size = new Size(157, 25);
            this.btnGetAllOplog.TabIndex = 5;
            this.btnGetAllOplog.Text = "Get All Oplog";
            this.btnGetAllOplog.UseVisualStyleBackColor = true;
            this.btnGetAllOplog.Click += new EventHandler(this.btnGetAllOplog_Click);
            this.btnGetPeriodLog.Location = new Point(24, 181);
            this.btnGetPeriodLog.Name = "btnGetPeriodLog";
            this.btnGetPeriodLog.Size = new Size(157, 25);
            this.btnGetPeriodLog.TabIndex = 6;
            this.btnGetPeriodLog.Text = "Get Period Oplog";
            this.btnGetPeriodLog.UseVisualStyleBackColor = true;
            this.btnGetPeriodLog.Click += new EventHandler(this.btnGetPeriodLog_Click);
            this.txtEndtimeOplog.Location = new Point(64, 149);
            this.txtEndtimeOplog.Name = "txtEndtimeOplog";
            this.txtEndtimeOplog.Size = new Size(121, 20);
            this.txtEndtimeOplog.TabIndex = 39;
            this.txtEndtimeOplog.Text = "2015-01-30 23:23:59";
            this.txtStarttimeOplog.Location = new Point(64, 116);
            this.txtStarttimeOplog.Name = "txtStarttimeOplog";
            this.txtStarttimeOplog.Size = new Size(119, 20);
            this.txtStarttimeOplog.TabIndex = 38;
            this.txtStarttimeOplog.Text = "2015-01-30 00:00:00";
            this.labStarttimeOplog.AutoSize = true;
            this.labStarttimeOplog.Location = new Point(5, 119);
            this.labStarttimeOplog.Name = "labStarttimeOplog";
            this.labStarttimeOplog.Size = new Size(53, 13);
            this.labStarttimeOplog.TabIndex = 36;
            this.labStarttimeOplog.Text = "StartTime";
            this.labEndtimeOplog.AutoSize = true;
            this.labEndtimeOplog.Location = new Point(11, 152);
            this.labEndtimeOplog.Name = "labEndtimeOplog";
            this.labEndtimeOplog.Size = new Size(47, 13);
            this.labEndtimeOplog.TabIndex = 37;
            this.labEndtimeOplog.Text = "EndTime";
            this.labMsg.AutoSize = true;
            this.labMsg.ForeColor = Color.Red;
            this.labMsg.Location = new Point(11, 45);
            this.labMsg.Name = "labMsg";
            this.labMsg.Size = new Size(25, 13);
            this.labMsg.TabIndex = 40;
            this.labMsg.Text = "___";
            this.labOpSN.AutoSize = true;
            this.labOpSN.Location = new Point(11, 87);
            this.labOpSN.Name = "labOpSN";
            this.labOpSN.Size = new Size(20, 13);
            this.labOpSN.TabIndex = 41;
            this.labOpSN.Text = "SN";
            this.cboOpSN.FormattingEnabled = true;
            this.cboOpSN.Location = new Point(64, 87);
            this.cboOpSN.Name = "cboOpSN";
            this.cboOpSN.Size = new Size(121, 21);
            this.cboOpSN.TabIndex = 42;
            this.cboOpSN.DropDown += new EventHandler(this.GetAllDevSNToCmbo);
            this.panel1.Controls.Add((Control) this.label7);
            this.panel1.Controls.Add((Control) this.cmb_DBID);
            this.panel1.Controls.Add((Control) this.label15);
            this.panel1.Controls.Add((Control) this.labMsg);
            this.panel1.Controls.Add((Control) this.btnGetAllOplog);
            this.panel1.Controls.Add((Control) this.cboOpSN);
            this.panel1.Controls.Add((Control) this.btnClearOpLog);
            this.panel1.Controls.Add((Control) this.btnGetPeriodLog);
            this.panel1.Controls.Add((Control) this.labOpSN);
            this.panel1.Controls.Add((Control) this.labEndtimeOplog);
            this.panel1.Controls.Add((Control) this.txtEndtimeOplog);
            this.panel1.Controls.Add((Control) this.labStarttimeOplog);
            this.panel1.Controls.Add((Control) this.txtStarttimeOplog);
            this.panel1.Dock = DockStyle.Right;
            this.panel1.Location = new Point(676, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new Size(211, 379);
            this.panel1.TabIndex = 43;
            this.label7.AutoSize = true;
            this.label7.ForeColor = Color.Red;
            this.label7.Location = new Point(191, 18);
            this.label7.Name = "label7";
            this.label7.Size = new Size(13, 13);
            this.label7.TabIndex = 45;
            this.label7.Text = "*";
            this.label7.ClientSizeChanged += new EventHandler(this.label7_ClientSizeChanged);
            this.label7.Click += new EventHandler(this.label7_Click);
            this.cmb_DBID.FormattingEnabled = true;
            this.cmb_DBID.Location = new Point(64, 15);
            this.cmb_DBID.Name = "cmb_DBID";
            this.cmb_DBID.Size = new Size(121, 21);
            this.cmb_DBID.TabIndex = 158;
            this.label15.AutoSize = true;
            this.label15.Location = new Point(3, 18);
            this.label15.Name = "label15";
            this.label15.Size = new Size(60, 13);
            this.label15.TabIndex = 157;
            this.label15.Text = "Database :";
            this.panel2.Controls.Add((Control) this.lvOplog);
            this.panel2.Dock = DockStyle.Fill;
            this.panel2.Location = new Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new Size(676, 379);
            this.panel2.TabIndex = 44;
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add((Control) this.panel2);
            this.Controls.Add((Control) this.panel1);
            this.Name = "OpLogMngTab";
            this.Size = new Size(887, 379);
            this.Load += new EventHandler(this.OplogManageTab_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
