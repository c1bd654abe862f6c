namespace SelsaVio.NewControl
{
    partial class UserMngTab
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
            this.lvUserInfo = new System.Windows.Forms.ListView();
            this.colIndex = new System.Windows.Forms.ColumnHeader();
            this.colDevSN = new System.Windows.Forms.ColumnHeader();
            this.colPIN = new System.Windows.Forms.ColumnHeader();
            this.colUserName = new System.Windows.Forms.ColumnHeader();
            this.colPri = new System.Windows.Forms.ColumnHeader();
            this.colCard = new System.Windows.Forms.ColumnHeader();
            this.colFP9 = new System.Windows.Forms.ColumnHeader();
            this.colFP10 = new System.Windows.Forms.ColumnHeader();
            this.colFace = new System.Windows.Forms.ColumnHeader();
            this.colBioData = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnGetAllUser = new System.Windows.Forms.Button();
            this.btnClearUser = new System.Windows.Forms.Button();
            this.cmb_DBID = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvUserInfo
            // 
            this.lvUserInfo.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colIndex,
            this.colDevSN,
            this.colPIN,
            this.colUserName,
            this.colPri,
            this.colCard,
            this.colFP9,
            this.colFP10,
            this.colFace,
            this.colBioData});
            this.lvUserInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvUserInfo.FullRowSelect = true;
            this.lvUserInfo.Location = new System.Drawing.Point(0, 0);
            this.lvUserInfo.Name = "lvUserInfo";
            this.lvUserInfo.Size = new System.Drawing.Size(686, 426);
            this.lvUserInfo.TabIndex = 2;
            this.lvUserInfo.UseCompatibleStateImageBehavior = false;
            this.lvUserInfo.View = System.Windows.Forms.View.Details;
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
            // colPIN
            // 
            this.colPIN.Text = "User ID";
            this.colPIN.Width = 80;
            // 
            // colUserName
            // 
            this.colUserName.Text = "Name";
            this.colUserName.Width = 110;
            // 
            // colPri
            // 
            this.colPri.Text = "Privilege";
            this.colPri.Width = 60;
            // 
            // colCard
            // 
            this.colCard.Text = "Card";
            this.colCard.Width = 90;
            // 
            // colFP9
            // 
            this.colFP9.Text = "FP9";
            this.colFP9.Width = 50;
            // 
            // colFP10
            // 
            this.colFP10.Text = "FP10";
            this.colFP10.Width = 50;
            // 
            // colFace
            // 
            this.colFace.Text = "Face";
            this.colFace.Width = 50;
            // 
            // colBioData
            // 
            this.colBioData.Text = "Bio Data";
            this.colBioData.Width = 60;
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.cmb_DBID);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Controls.Add(this.btnGetAllUser);
            this.panel1.Controls.Add(this.btnClearUser);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel1.Location = new System.Drawing.Point(686, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(199, 426);
            this.panel1.TabIndex = 52;
            // 
            // btnGetAllUser
            // 
            this.btnGetAllUser.Location = new System.Drawing.Point(17, 60);
            this.btnGetAllUser.Name = "btnGetAllUser";
            this.btnGetAllUser.Size = new System.Drawing.Size(157, 25);
            this.btnGetAllUser.TabIndex = 40;
            this.btnGetAllUser.Text = "Get All Users";
            this.btnGetAllUser.UseVisualStyleBackColor = true;
            this.btnGetAllUser.Click += new System.EventHandler(this.btnGetAllUser_Click);
            // 
            // btnClearUser
            // 
            this.btnClearUser.Location = new System.Drawing.Point(17, 95);
            this.btnClearUser.Name = "btnClearUser";
            this.btnClearUser.Size = new System.Drawing.Size(157, 25);
            this.btnClearUser.TabIndex = 41;
            this.btnClearUser.Text = "Clear";
            this.btnClearUser.UseVisualStyleBackColor = true;
            this.btnClearUser.Click += new System.EventHandler(this.btnClearUser_Click);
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
            // UserMngTab
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lvUserInfo);
            this.Controls.Add(this.panel1);
            this.Name = "UserMngTab";
            this.Size = new System.Drawing.Size(885, 426);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        private System.Windows.Forms.ListView lvUserInfo;
        private System.Windows.Forms.ColumnHeader colIndex;
        private System.Windows.Forms.ColumnHeader colDevSN;
        private System.Windows.Forms.ColumnHeader colPIN;
        private System.Windows.Forms.ColumnHeader colUserName;
        private System.Windows.Forms.ColumnHeader colPri;
        private System.Windows.Forms.ColumnHeader colCard;
        private System.Windows.Forms.ColumnHeader colFP9;
        private System.Windows.Forms.ColumnHeader colFP10;
        private System.Windows.Forms.ColumnHeader colFace;
        private System.Windows.Forms.ColumnHeader colBioData;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnGetAllUser;
        private System.Windows.Forms.Button btnClearUser;
        private System.Windows.Forms.ComboBox cmb_DBID;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label7;
    }
}
