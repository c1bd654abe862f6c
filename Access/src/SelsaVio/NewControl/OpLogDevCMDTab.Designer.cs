namespace SelsaVio.NewControl
{
    partial class OpLogDevCMDTab
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.btnClearOpLog = new System.Windows.Forms.Button();
            this.btnGetAllOplog = new System.Windows.Forms.Button();
            this.btnGetPeriodLog = new System.Windows.Forms.Button();
            this.txtEndtimeOplog = new System.Windows.Forms.TextBox();
            this.txtStarttimeOplog = new System.Windows.Forms.TextBox();
            this.labStarttimeOplog = new System.Windows.Forms.Label();
            this.labEndtimeOplog = new System.Windows.Forms.Label();
            this.labMsg = new System.Windows.Forms.Label();
            this.labOpSN = new System.Windows.Forms.Label();
            this.cboOpSN = new System.Windows.Forms.ComboBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.label7 = new System.Windows.Forms.Label();
            this.cmb_DBID = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.txtReturnValue = new System.Windows.Forms.TextBox();
            this.txtDevCmd = new System.Windows.Forms.TextBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.lvOplog = new System.Windows.Forms.ListView();
            this.colAttIndex = new System.Windows.Forms.ColumnHeader();
            this.colId = new System.Windows.Forms.ColumnHeader();
            this.colDeviceID = new System.Windows.Forms.ColumnHeader();
            this.colContent = new System.Windows.Forms.ColumnHeader();
            this.ColCommitTime = new System.Windows.Forms.ColumnHeader();
            this.colTransTime = new System.Windows.Forms.ColumnHeader();
            this.colResponseTime = new System.Windows.Forms.ColumnHeader();
            this.colReturnValue = new System.Windows.Forms.ColumnHeader();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnClearOpLog
            // 
            this.btnClearOpLog.Location = new System.Drawing.Point(27, 311);
            this.btnClearOpLog.Name = "btnClearOpLog";
            this.btnClearOpLog.Size = new System.Drawing.Size(158, 25);
            this.btnClearOpLog.TabIndex = 4;
            this.btnClearOpLog.Text = "Clear List Data";
            this.btnClearOpLog.UseVisualStyleBackColor = true;
            this.btnClearOpLog.Click += new System.EventHandler(this.btnClearOpLog_Click);
            // 
            // btnGetAllOplog
            // 
            this.btnGetAllOplog.Location = new System.Drawing.Point(27, 286);
            this.btnGetAllOplog.Name = "btnGetAllOplog";
            this.btnGetAllOplog.Size = new System.Drawing.Size(157, 25);
            this.btnGetAllOplog.TabIndex = 5;
            this.btnGetAllOplog.Text = "Get All";
            this.btnGetAllOplog.UseVisualStyleBackColor = true;
            this.btnGetAllOplog.Click += new System.EventHandler(this.btnGetAllOplog_Click);
            // 
            // btnGetPeriodLog
            // 
            this.btnGetPeriodLog.Location = new System.Drawing.Point(28, 260);
            this.btnGetPeriodLog.Name = "btnGetPeriodLog";
            this.btnGetPeriodLog.Size = new System.Drawing.Size(157, 25);
            this.btnGetPeriodLog.TabIndex = 6;
            this.btnGetPeriodLog.Text = "Get Period ";
            this.btnGetPeriodLog.UseVisualStyleBackColor = true;
            this.btnGetPeriodLog.Click += new System.EventHandler(this.btnGetPeriodLog_Click);
            // 
            // txtEndtimeOplog
            // 
            this.txtEndtimeOplog.Location = new System.Drawing.Point(67, 234);
            this.txtEndtimeOplog.Name = "txtEndtimeOplog";
            this.txtEndtimeOplog.Size = new System.Drawing.Size(121, 20);
            this.txtEndtimeOplog.TabIndex = 39;
            this.txtEndtimeOplog.Text = "2015-01-30 23:23:59";
            // 
            // txtStarttimeOplog
            // 
            this.txtStarttimeOplog.Location = new System.Drawing.Point(67, 207);
            this.txtStarttimeOplog.Name = "txtStarttimeOplog";
            this.txtStarttimeOplog.Size = new System.Drawing.Size(119, 20);
            this.txtStarttimeOplog.TabIndex = 38;
            this.txtStarttimeOplog.Text = "2015-01-30 00:00:00";
            // 
            // labStarttimeOplog
            // 
            this.labStarttimeOplog.AutoSize = true;
            this.labStarttimeOplog.Location = new System.Drawing.Point(8, 210);
            this.labStarttimeOplog.Name = "labStarttimeOplog";
            this.labStarttimeOplog.Size = new System.Drawing.Size(53, 13);
            this.labStarttimeOplog.TabIndex = 36;
            this.labStarttimeOplog.Text = "StartTime";
            // 
            // labEndtimeOplog
            // 
            this.labEndtimeOplog.AutoSize = true;
            this.labEndtimeOplog.Location = new System.Drawing.Point(14, 237);
            this.labEndtimeOplog.Name = "labEndtimeOplog";
            this.labEndtimeOplog.Size = new System.Drawing.Size(47, 13);
            this.labEndtimeOplog.TabIndex = 37;
            this.labEndtimeOplog.Text = "EndTime";
            // 
            // labMsg
            // 
            this.labMsg.AutoSize = true;
            this.labMsg.ForeColor = System.Drawing.Color.Red;
            this.labMsg.Location = new System.Drawing.Point(9, 345);
            this.labMsg.Name = "labMsg";
            this.labMsg.Size = new System.Drawing.Size(25, 13);
            this.labMsg.TabIndex = 40;
            this.labMsg.Text = "___";
            // 
            // labOpSN
            // 
            this.labOpSN.AutoSize = true;
            this.labOpSN.Location = new System.Drawing.Point(14, 178);
            this.labOpSN.Name = "labOpSN";
            this.labOpSN.Size = new System.Drawing.Size(20, 13);
            this.labOpSN.TabIndex = 41;
            this.labOpSN.Text = "SN";
            // 
            // cboOpSN
            // 
            this.cboOpSN.FormattingEnabled = true;
            this.cboOpSN.Location = new System.Drawing.Point(67, 178);
            this.cboOpSN.Name = "cboOpSN";
            this.cboOpSN.Size = new System.Drawing.Size(121, 21);
            this.cboOpSN.TabIndex = 42;
            this.cboOpSN.DropDown += new System.EventHandler(this.GetAllDevSNToCmbo);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.cmb_DBID);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.txtReturnValue);
            this.panel1.Controls.Add(this.txtDevCmd);
            this.panel1.Controls.Add(this.labMsg);
            this.panel1.Controls.Add(this.btnGetAllOplog);
            this.panel1.Controls.Add(this.cboOpSN);
            this.panel1.Controls.Add(this.btnClearOpLog);
            this.panel1.Controls.Add(this.btnGetPeriodLog);
            this.panel1.Controls.Add(this.labOpSN);
            this.panel1.Controls.Add(this.labEndtimeOplog);
            this.panel1.Controls.Add(this.txtEndtimeOplog);
            this.panel1.Controls.Add(this.labStarttimeOplog);
            this.panel1.Controls.Add(this.txtStarttimeOplog);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel1.Location = new System.Drawing.Point(676, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(211, 379);
            this.panel1.TabIndex = 43;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.ForeColor = System.Drawing.Color.Red;
            this.label7.Location = new System.Drawing.Point(195, 6);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(13, 13);
            this.label7.TabIndex = 45;
            this.label7.Text = "*";
            this.label7.Click += new System.EventHandler(this.label7_Click);
            // 
            // cmb_DBID
            // 
            this.cmb_DBID.FormattingEnabled = true;
            this.cmb_DBID.Location = new System.Drawing.Point(74, 3);
            this.cmb_DBID.Name = "cmb_DBID";
            this.cmb_DBID.Size = new System.Drawing.Size(121, 21);
            this.cmb_DBID.TabIndex = 158;
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(8, 6);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(60, 13);
            this.label15.TabIndex = 157;
            this.label15.Text = "Database :";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(3, 115);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(69, 13);
            this.label2.TabIndex = 46;
            this.label2.Text = "Return value";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(6, 37);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(46, 13);
            this.label1.TabIndex = 45;
            this.label1.Text = "Content";
            // 
            // txtReturnValue
            // 
            this.txtReturnValue.Location = new System.Drawing.Point(3, 134);
            this.txtReturnValue.Multiline = true;
            this.txtReturnValue.Name = "txtReturnValue";
            this.txtReturnValue.Size = new System.Drawing.Size(202, 38);
            this.txtReturnValue.TabIndex = 44;
            // 
            // txtDevCmd
            // 
            this.txtDevCmd.Location = new System.Drawing.Point(6, 53);
            this.txtDevCmd.Multiline = true;
            this.txtDevCmd.Name = "txtDevCmd";
            this.txtDevCmd.Size = new System.Drawing.Size(202, 59);
            this.txtDevCmd.TabIndex = 43;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.lvOplog);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(676, 379);
            this.panel2.TabIndex = 44;
            // 
            // lvOplog
            // 
            this.lvOplog.BackColor = System.Drawing.SystemColors.Window;
            this.lvOplog.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colAttIndex,
            this.colId,
            this.colDeviceID,
            this.colContent,
            this.ColCommitTime,
            this.colTransTime,
            this.colResponseTime,
            this.colReturnValue});
            this.lvOplog.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvOplog.FullRowSelect = true;
            this.lvOplog.Location = new System.Drawing.Point(0, 0);
            this.lvOplog.Name = "lvOplog";
            this.lvOplog.Size = new System.Drawing.Size(676, 379);
            this.lvOplog.TabIndex = 3;
            this.lvOplog.UseCompatibleStateImageBehavior = false;
            this.lvOplog.View = System.Windows.Forms.View.Details;
            this.lvOplog.SelectedIndexChanged += new System.EventHandler(this.lvOplog_SelectedIndexChanged);
            // 
            // colAttIndex
            // 
            this.colAttIndex.Text = "Index";
            this.colAttIndex.Width = 53;
            // 
            // colId
            // 
            this.colId.Text = "ID";
            this.colId.Width = 40;
            // 
            // colDeviceID
            // 
            this.colDeviceID.Text = "Device ID";
            this.colDeviceID.Width = 92;
            // 
            // colContent
            // 
            this.colContent.Text = "Content";
            this.colContent.Width = 79;
            // 
            // ColCommitTime
            // 
            this.ColCommitTime.Text = "CommitTime";
            this.ColCommitTime.Width = 98;
            // 
            // colTransTime
            // 
            this.colTransTime.Text = "TransTime";
            this.colTransTime.Width = 136;
            // 
            // colResponseTime
            // 
            this.colResponseTime.Text = "ResponseTime";
            this.colResponseTime.Width = 108;
            // 
            // colReturnValue
            // 
            this.colReturnValue.Text = "ReturnValue";
            this.colReturnValue.Width = 84;
            // 
            // OpLogDevCMDTab
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "OpLogDevCMDTab";
            this.Size = new System.Drawing.Size(887, 379);
            this.Load += new System.EventHandler(this.OplogManageTab_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnClearOpLog;
        private System.Windows.Forms.Button btnGetAllOplog;
        private System.Windows.Forms.Button btnGetPeriodLog;
        private System.Windows.Forms.TextBox txtEndtimeOplog;
        private System.Windows.Forms.TextBox txtStarttimeOplog;
        private System.Windows.Forms.Label labStarttimeOplog;
        private System.Windows.Forms.Label labEndtimeOplog;
        private System.Windows.Forms.Label labMsg;
        private System.Windows.Forms.Label labOpSN;
        private System.Windows.Forms.ComboBox cboOpSN;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView lvOplog;
        private System.Windows.Forms.ColumnHeader colAttIndex;
        private System.Windows.Forms.ColumnHeader colDeviceID;
        private System.Windows.Forms.ColumnHeader colContent;
        private System.Windows.Forms.ColumnHeader ColCommitTime;
        private System.Windows.Forms.ColumnHeader colTransTime;
        private System.Windows.Forms.ColumnHeader colResponseTime;
        private System.Windows.Forms.ColumnHeader colReturnValue;
        private System.Windows.Forms.TextBox txtDevCmd;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtReturnValue;
        private System.Windows.Forms.ColumnHeader colId;
        private System.Windows.Forms.ComboBox cmb_DBID;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label7;
    }
}
