namespace SelsaVio.NewControl
{
    partial class DevManageTab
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
            this.lvDevice = new System.Windows.Forms.ListView();
            this.colIndex = new System.Windows.Forms.ColumnHeader();
            this.colDevSN = new System.Windows.Forms.ColumnHeader();
            this.colDevName = new System.Windows.Forms.ColumnHeader();
            this.colDevIP = new System.Windows.Forms.ColumnHeader();
            this.colFirmware = new System.Windows.Forms.ColumnHeader();
            this.colLastRequest = new System.Windows.Forms.ColumnHeader();
            this.colAttStamp = new System.Windows.Forms.ColumnHeader();
            this.colOpStamp = new System.Windows.Forms.ColumnHeader();
            this.colPhotoStamp = new System.Windows.Forms.ColumnHeader();
            this.colTransFlag = new System.Windows.Forms.ColumnHeader();
            this.colRealtime = new System.Windows.Forms.ColumnHeader();
            this.colDelay = new System.Windows.Forms.ColumnHeader();
            this.colTransInterval = new System.Windows.Forms.ColumnHeader();
            this.colTimeZone = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnGetAllDev = new System.Windows.Forms.Button();
            this.btnClearDev = new System.Windows.Forms.Button();
            this.cmb_DBID = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvDevice
            // 
            this.lvDevice.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colIndex,
            this.colDevSN,
            this.colDevName,
            this.colDevIP,
            this.colFirmware,
            this.colLastRequest,
            this.colAttStamp,
            this.colOpStamp,
            this.colPhotoStamp,
            this.colTransFlag,
            this.colRealtime,
            this.colDelay,
            this.colTransInterval,
            this.colTimeZone});
            this.lvDevice.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvDevice.FullRowSelect = true;
            this.lvDevice.Location = new System.Drawing.Point(0, 0);
            this.lvDevice.Name = "lvDevice";
            this.lvDevice.Size = new System.Drawing.Size(686, 426);
            this.lvDevice.TabIndex = 2;
            this.lvDevice.UseCompatibleStateImageBehavior = false;
            this.lvDevice.View = System.Windows.Forms.View.Details;
            // 
            // colIndex
            // 
            this.colIndex.Text = "Index";
            this.colIndex.Width = 45;
            // 
            // colDevSN
            // 
            this.colDevSN.Text = "SN";
            this.colDevSN.Width = 110;
            // 
            // colDevName
            // 
            this.colDevName.Text = "Name";
            this.colDevName.Width = 90;
            // 
            // colDevIP
            // 
            this.colDevIP.Text = "IP";
            this.colDevIP.Width = 95;
            // 
            // colFirmware
            // 
            this.colFirmware.Text = "Firmware";
            this.colFirmware.Width = 110;
            // 
            // colLastRequest
            // 
            this.colLastRequest.Text = "Last Request";
            this.colLastRequest.Width = 120;
            // 
            // colAttStamp
            // 
            this.colAttStamp.Text = "ATTLOG Stamp";
            this.colAttStamp.Width = 90;
            // 
            // colOpStamp
            // 
            this.colOpStamp.Text = "OPERLOG Stamp";
            this.colOpStamp.Width = 95;
            // 
            // colPhotoStamp
            // 
            this.colPhotoStamp.Text = "ATTPHOTO Stamp";
            this.colPhotoStamp.Width = 100;
            // 
            // colTransFlag
            // 
            this.colTransFlag.Text = "TransFlag";
            this.colTransFlag.Width = 150;
            // 
            // colRealtime
            // 
            this.colRealtime.Text = "Realtime";
            this.colRealtime.Width = 60;
            // 
            // colDelay
            // 
            this.colDelay.Text = "Delay";
            this.colDelay.Width = 50;
            // 
            // colTransInterval
            // 
            this.colTransInterval.Text = "TransInterval";
            this.colTransInterval.Width = 80;
            // 
            // colTimeZone
            // 
            this.colTimeZone.Text = "TimeZone";
            this.colTimeZone.Width = 65;
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.cmb_DBID);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Controls.Add(this.btnGetAllDev);
            this.panel1.Controls.Add(this.btnClearDev);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel1.Location = new System.Drawing.Point(686, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(199, 426);
            this.panel1.TabIndex = 52;
            // 
            // btnGetAllDev
            // 
            this.btnGetAllDev.Location = new System.Drawing.Point(17, 60);
            this.btnGetAllDev.Name = "btnGetAllDev";
            this.btnGetAllDev.Size = new System.Drawing.Size(157, 25);
            this.btnGetAllDev.TabIndex = 40;
            this.btnGetAllDev.Text = "Get All Devices";
            this.btnGetAllDev.UseVisualStyleBackColor = true;
            this.btnGetAllDev.Click += new System.EventHandler(this.btnGetAllDev_Click);
            // 
            // btnClearDev
            // 
            this.btnClearDev.Location = new System.Drawing.Point(17, 95);
            this.btnClearDev.Name = "btnClearDev";
            this.btnClearDev.Size = new System.Drawing.Size(157, 25);
            this.btnClearDev.TabIndex = 41;
            this.btnClearDev.Text = "Clear";
            this.btnClearDev.UseVisualStyleBackColor = true;
            this.btnClearDev.Click += new System.EventHandler(this.btnClearDev_Click);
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
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.ForeColor = System.Drawing.Color.Red;
            this.label7.Location = new System.Drawing.Point(186, 6);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(13, 13);
            this.label7.TabIndex = 157;
            this.label7.Text = "*";
            this.label7.Click += new System.EventHandler(this.label7_Click);
            // 
            // DevManageTab
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lvDevice);
            this.Controls.Add(this.panel1);
            this.Name = "DevManageTab";
            this.Size = new System.Drawing.Size(885, 426);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        private System.Windows.Forms.ListView lvDevice;
        private System.Windows.Forms.ColumnHeader colIndex;
        private System.Windows.Forms.ColumnHeader colDevSN;
        private System.Windows.Forms.ColumnHeader colDevName;
        private System.Windows.Forms.ColumnHeader colDevIP;
        private System.Windows.Forms.ColumnHeader colFirmware;
        private System.Windows.Forms.ColumnHeader colLastRequest;
        private System.Windows.Forms.ColumnHeader colAttStamp;
        private System.Windows.Forms.ColumnHeader colOpStamp;
        private System.Windows.Forms.ColumnHeader colPhotoStamp;
        private System.Windows.Forms.ColumnHeader colTransFlag;
        private System.Windows.Forms.ColumnHeader colRealtime;
        private System.Windows.Forms.ColumnHeader colDelay;
        private System.Windows.Forms.ColumnHeader colTransInterval;
        private System.Windows.Forms.ColumnHeader colTimeZone;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnGetAllDev;
        private System.Windows.Forms.Button btnClearDev;
        private System.Windows.Forms.ComboBox cmb_DBID;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label7;
    }
}
