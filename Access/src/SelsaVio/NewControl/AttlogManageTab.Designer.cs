namespace SelsaVio.NewControl
{
    partial class AttlogManageTab
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lvAttlogs = new System.Windows.Forms.ListView();
            this.colAttIndex = new System.Windows.Forms.ColumnHeader();
            this.colDeviceID = new System.Windows.Forms.ColumnHeader();
            this.colUserID = new System.Windows.Forms.ColumnHeader();
            this.ColUserName = new System.Windows.Forms.ColumnHeader();
            this.colAttTime = new System.Windows.Forms.ColumnHeader();
            this.colTemprature = new System.Windows.Forms.ColumnHeader();
            this.colattstatestr = new System.Windows.Forms.ColumnHeader();
            this.colVerifycodestr = new System.Windows.Forms.ColumnHeader();
            this.colWorkcode = new System.Windows.Forms.ColumnHeader();
            this.colAttState = new System.Windows.Forms.ColumnHeader();
            this.colVerifyMode = new System.Windows.Forms.ColumnHeader();
            this.btnClearListAttLog = new System.Windows.Forms.Button();
            this.labMsgAtt = new System.Windows.Forms.Label();
            this.txtEndtimeAtt = new System.Windows.Forms.TextBox();
            this.txtStarttimeAtt = new System.Windows.Forms.TextBox();
            this.labStarttimeAtt = new System.Windows.Forms.Label();
            this.labEndtimeAtt = new System.Windows.Forms.Label();
            this.btnGetPeriodAttLog = new System.Windows.Forms.Button();
            this.btnGetAllAttlog = new System.Windows.Forms.Button();
            this.labUserID = new System.Windows.Forms.Label();
            this.txtUserID = new System.Windows.Forms.TextBox();
            this.cboAttSN = new System.Windows.Forms.ComboBox();
            this.labAttSN = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.chEnableCalsCount = new System.Windows.Forms.CheckBox();
            this.label7 = new System.Windows.Forms.Label();
            this.cmb_DBID = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.chorderbyuserid = new System.Windows.Forms.CheckBox();
            this.chorderbyDevice = new System.Windows.Forms.CheckBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvAttlogs
            // 
            this.lvAttlogs.BackColor = System.Drawing.SystemColors.Window;
            this.lvAttlogs.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colAttIndex,
            this.colDeviceID,
            this.colUserID,
            this.ColUserName,
            this.colAttTime,
            this.colTemprature,
            this.colattstatestr,
            this.colVerifycodestr,
            this.colWorkcode,
            this.colAttState,
            this.colVerifyMode});
            this.lvAttlogs.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvAttlogs.FullRowSelect = true;
            this.lvAttlogs.Location = new System.Drawing.Point(0, 0);
            this.lvAttlogs.Name = "lvAttlogs";
            this.lvAttlogs.Size = new System.Drawing.Size(668, 426);
            this.lvAttlogs.TabIndex = 2;
            this.lvAttlogs.UseCompatibleStateImageBehavior = false;
            this.lvAttlogs.View = System.Windows.Forms.View.Details;
            this.lvAttlogs.SelectedIndexChanged += new System.EventHandler(this.lvAttlogs_SelectedIndexChanged);
            // 
            // colAttIndex
            // 
            this.colAttIndex.Text = "Index";
            this.colAttIndex.Width = 40;
            // 
            // colDeviceID
            // 
            this.colDeviceID.Text = "Device ID";
            this.colDeviceID.Width = 90;
            // 
            // colUserID
            // 
            this.colUserID.Text = "User ID";
            this.colUserID.Width = 79;
            // 
            // ColUserName
            // 
            this.ColUserName.Text = "Name";
            this.ColUserName.Width = 98;
            // 
            // colAttTime
            // 
            this.colAttTime.Text = "AttTime";
            this.colAttTime.Width = 136;
            // 
            // colTemprature
            // 
            this.colTemprature.Text = "Temprature";
            this.colTemprature.Width = 54;
            // 
            // colattstatestr
            // 
            this.colattstatestr.Text = "AttState";
            // 
            // colVerifycodestr
            // 
            this.colVerifycodestr.Text = "Verify Mode";
            this.colVerifycodestr.Width = 73;
            // 
            // colWorkcode
            // 
            this.colWorkcode.Text = "Workcode";
            this.colWorkcode.Width = 66;
            // 
            // colAttState
            // 
            this.colAttState.Text = "AttState";
            this.colAttState.Width = 53;
            // 
            // colVerifyMode
            // 
            this.colVerifyMode.Text = "Verify Mode";
            this.colVerifyMode.Width = 74;
            // 
            // btnClearListAttLog
            // 
            this.btnClearListAttLog.Location = new System.Drawing.Point(17, 336);
            this.btnClearListAttLog.Name = "btnClearListAttLog";
            this.btnClearListAttLog.Size = new System.Drawing.Size(157, 25);
            this.btnClearListAttLog.TabIndex = 3;
            this.btnClearListAttLog.Text = "Clear List Data";
            this.btnClearListAttLog.UseVisualStyleBackColor = true;
            this.btnClearListAttLog.Click += new System.EventHandler(this.btnClearListLog_Click);
            // 
            // labMsgAtt
            // 
            this.labMsgAtt.AutoSize = true;
            this.labMsgAtt.ForeColor = System.Drawing.Color.Red;
            this.labMsgAtt.Location = new System.Drawing.Point(15, 31);
            this.labMsgAtt.Name = "labMsgAtt";
            this.labMsgAtt.Size = new System.Drawing.Size(25, 13);
            this.labMsgAtt.TabIndex = 47;
            this.labMsgAtt.Text = "___";
            // 
            // txtEndtimeAtt
            // 
            this.txtEndtimeAtt.Location = new System.Drawing.Point(66, 125);
            this.txtEndtimeAtt.Name = "txtEndtimeAtt";
            this.txtEndtimeAtt.Size = new System.Drawing.Size(121, 20);
            this.txtEndtimeAtt.TabIndex = 46;
            this.txtEndtimeAtt.Text = "2015-01-30 23:23:59";
            // 
            // txtStarttimeAtt
            // 
            this.txtStarttimeAtt.Location = new System.Drawing.Point(66, 92);
            this.txtStarttimeAtt.Name = "txtStarttimeAtt";
            this.txtStarttimeAtt.Size = new System.Drawing.Size(121, 20);
            this.txtStarttimeAtt.TabIndex = 45;
            this.txtStarttimeAtt.Text = "2015-01-30 00:00:00";
            // 
            // labStarttimeAtt
            // 
            this.labStarttimeAtt.AutoSize = true;
            this.labStarttimeAtt.Location = new System.Drawing.Point(4, 96);
            this.labStarttimeAtt.Name = "labStarttimeAtt";
            this.labStarttimeAtt.Size = new System.Drawing.Size(53, 13);
            this.labStarttimeAtt.TabIndex = 43;
            this.labStarttimeAtt.Text = "StartTime";
            // 
            // labEndtimeAtt
            // 
            this.labEndtimeAtt.AutoSize = true;
            this.labEndtimeAtt.Location = new System.Drawing.Point(4, 128);
            this.labEndtimeAtt.Name = "labEndtimeAtt";
            this.labEndtimeAtt.Size = new System.Drawing.Size(47, 13);
            this.labEndtimeAtt.TabIndex = 44;
            this.labEndtimeAtt.Text = "EndTime";
            // 
            // btnGetPeriodAttLog
            // 
            this.btnGetPeriodAttLog.Location = new System.Drawing.Point(18, 273);
            this.btnGetPeriodAttLog.Name = "btnGetPeriodAttLog";
            this.btnGetPeriodAttLog.Size = new System.Drawing.Size(157, 25);
            this.btnGetPeriodAttLog.TabIndex = 42;
            this.btnGetPeriodAttLog.Text = "Get Period Attlog";
            this.btnGetPeriodAttLog.UseVisualStyleBackColor = true;
            this.btnGetPeriodAttLog.Click += new System.EventHandler(this.btnGetPeriodAttLog_Click);
            // 
            // btnGetAllAttlog
            // 
            this.btnGetAllAttlog.Location = new System.Drawing.Point(17, 304);
            this.btnGetAllAttlog.Name = "btnGetAllAttlog";
            this.btnGetAllAttlog.Size = new System.Drawing.Size(157, 25);
            this.btnGetAllAttlog.TabIndex = 41;
            this.btnGetAllAttlog.Text = "Get All Attlog";
            this.btnGetAllAttlog.UseVisualStyleBackColor = true;
            this.btnGetAllAttlog.Click += new System.EventHandler(this.btnGetAllAttlog_Click);
            // 
            // labUserID
            // 
            this.labUserID.AutoSize = true;
            this.labUserID.Location = new System.Drawing.Point(4, 161);
            this.labUserID.Name = "labUserID";
            this.labUserID.Size = new System.Drawing.Size(40, 13);
            this.labUserID.TabIndex = 48;
            this.labUserID.Text = "UserID";
            // 
            // txtUserID
            // 
            this.txtUserID.Location = new System.Drawing.Point(66, 157);
            this.txtUserID.Name = "txtUserID";
            this.txtUserID.Size = new System.Drawing.Size(121, 20);
            this.txtUserID.TabIndex = 49;
            // 
            // cboAttSN
            // 
            this.cboAttSN.FormattingEnabled = true;
            this.cboAttSN.Location = new System.Drawing.Point(66, 60);
            this.cboAttSN.Name = "cboAttSN";
            this.cboAttSN.Size = new System.Drawing.Size(121, 21);
            this.cboAttSN.TabIndex = 51;
            this.cboAttSN.DropDown += new System.EventHandler(this.GetAllDevSNToCmbo);
            // 
            // labAttSN
            // 
            this.labAttSN.AutoSize = true;
            this.labAttSN.Location = new System.Drawing.Point(4, 63);
            this.labAttSN.Name = "labAttSN";
            this.labAttSN.Size = new System.Drawing.Size(20, 13);
            this.labAttSN.TabIndex = 50;
            this.labAttSN.Text = "SN";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.chEnableCalsCount);
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.cmb_DBID);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Controls.Add(this.chorderbyuserid);
            this.panel1.Controls.Add(this.chorderbyDevice);
            this.panel1.Controls.Add(this.labMsgAtt);
            this.panel1.Controls.Add(this.cboAttSN);
            this.panel1.Controls.Add(this.btnClearListAttLog);
            this.panel1.Controls.Add(this.labAttSN);
            this.panel1.Controls.Add(this.btnGetAllAttlog);
            this.panel1.Controls.Add(this.txtUserID);
            this.panel1.Controls.Add(this.btnGetPeriodAttLog);
            this.panel1.Controls.Add(this.labUserID);
            this.panel1.Controls.Add(this.labEndtimeAtt);
            this.panel1.Controls.Add(this.labStarttimeAtt);
            this.panel1.Controls.Add(this.txtEndtimeAtt);
            this.panel1.Controls.Add(this.txtStarttimeAtt);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel1.Location = new System.Drawing.Point(668, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(217, 426);
            this.panel1.TabIndex = 52;
            // 
            // chEnableCalsCount
            // 
            this.chEnableCalsCount.AutoSize = true;
            this.chEnableCalsCount.Location = new System.Drawing.Point(18, 229);
            this.chEnableCalsCount.Name = "chEnableCalsCount";
            this.chEnableCalsCount.Size = new System.Drawing.Size(160, 17);
            this.chEnableCalsCount.TabIndex = 160;
            this.chEnableCalsCount.Text = "Compare to employee name";
            this.chEnableCalsCount.UseVisualStyleBackColor = true;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.ForeColor = System.Drawing.Color.Red;
            this.label7.Location = new System.Drawing.Point(186, 6);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(13, 13);
            this.label7.TabIndex = 157;
            this.label7.Text = "*";
            // 
            // cmb_DBID
            // 
            this.cmb_DBID.FormattingEnabled = true;
            this.cmb_DBID.Location = new System.Drawing.Point(66, 3);
            this.cmb_DBID.Name = "cmb_DBID";
            this.cmb_DBID.Size = new System.Drawing.Size(121, 21);
            this.cmb_DBID.TabIndex = 156;
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(2, 6);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(60, 13);
            this.label15.TabIndex = 155;
            this.label15.Text = "Database :";
            // 
            // chorderbyuserid
            // 
            this.chorderbyuserid.AutoSize = true;
            this.chorderbyuserid.Location = new System.Drawing.Point(18, 206);
            this.chorderbyuserid.Name = "chorderbyuserid";
            this.chorderbyuserid.Size = new System.Drawing.Size(101, 17);
            this.chorderbyuserid.TabIndex = 54;
            this.chorderbyuserid.Text = "Order by userid";
            this.chorderbyuserid.UseVisualStyleBackColor = true;
            // 
            // chorderbyDevice
            // 
            this.chorderbyDevice.AutoSize = true;
            this.chorderbyDevice.Location = new System.Drawing.Point(18, 183);
            this.chorderbyDevice.Name = "chorderbyDevice";
            this.chorderbyDevice.Size = new System.Drawing.Size(104, 17);
            this.chorderbyDevice.TabIndex = 53;
            this.chorderbyDevice.Text = "Order by Device";
            this.chorderbyDevice.UseVisualStyleBackColor = true;
            // 
            // AttlogManageTab
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lvAttlogs);
            this.Controls.Add(this.panel1);
            this.Name = "AttlogManageTab";
            this.Size = new System.Drawing.Size(885, 426);
            this.Load += new System.EventHandler(this.AttlogManageTab_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.ListView lvAttlogs;
        private System.Windows.Forms.ColumnHeader colAttIndex;
        private System.Windows.Forms.ColumnHeader colDeviceID;
        private System.Windows.Forms.ColumnHeader colUserID;
        private System.Windows.Forms.ColumnHeader colAttState;
        private System.Windows.Forms.ColumnHeader colVerifyMode;
        private System.Windows.Forms.ColumnHeader colAttTime;
        private System.Windows.Forms.ColumnHeader colWorkcode;
        private System.Windows.Forms.Button btnClearListAttLog;
        private System.Windows.Forms.Label labMsgAtt;
        private System.Windows.Forms.TextBox txtEndtimeAtt;
        private System.Windows.Forms.TextBox txtStarttimeAtt;
        private System.Windows.Forms.Label labStarttimeAtt;
        private System.Windows.Forms.Label labEndtimeAtt;
        private System.Windows.Forms.Button btnGetPeriodAttLog;
        private System.Windows.Forms.Button btnGetAllAttlog;
        private System.Windows.Forms.Label labUserID;
        private System.Windows.Forms.TextBox txtUserID;
        private System.Windows.Forms.ComboBox cboAttSN;
        private System.Windows.Forms.Label labAttSN;
        private System.Windows.Forms.ColumnHeader colTemprature;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ColumnHeader colVerifycodestr;
        private System.Windows.Forms.ColumnHeader colattstatestr;
        private System.Windows.Forms.ColumnHeader ColUserName;
        private System.Windows.Forms.CheckBox chorderbyuserid;
        private System.Windows.Forms.CheckBox chorderbyDevice;
        private System.Windows.Forms.ComboBox cmb_DBID;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.CheckBox chEnableCalsCount;
    }
}
