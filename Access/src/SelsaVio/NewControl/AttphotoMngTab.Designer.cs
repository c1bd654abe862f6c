namespace SelsaVio.NewControl
{
    partial class AttphotoMngTab
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AttphotoMngTab));
            this.lvAttPhoto = new System.Windows.Forms.ListView();
            this.colIndex = new System.Windows.Forms.ColumnHeader();
            this.colAttphotoName = new System.Windows.Forms.ColumnHeader();
            this.colPhotoType = new System.Windows.Forms.ColumnHeader();
            this.colSize = new System.Windows.Forms.ColumnHeader();
            this.picAttpho = new System.Windows.Forms.PictureBox();
            this.labPhotoName = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.label7 = new System.Windows.Forms.Label();
            this.labMsgAtt = new System.Windows.Forms.Label();
            this.cmb_DBID = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.btnRefresh = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.picAttpho)).BeginInit();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvAttPhoto
            // 
            this.lvAttPhoto.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colIndex,
            this.colAttphotoName,
            this.colPhotoType,
            this.colSize});
            this.lvAttPhoto.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvAttPhoto.FullRowSelect = true;
            this.lvAttPhoto.Location = new System.Drawing.Point(0, 0);
            this.lvAttPhoto.Name = "lvAttPhoto";
            this.lvAttPhoto.Size = new System.Drawing.Size(877, 379);
            this.lvAttPhoto.TabIndex = 3;
            this.lvAttPhoto.UseCompatibleStateImageBehavior = false;
            this.lvAttPhoto.View = System.Windows.Forms.View.Details;
            this.lvAttPhoto.SelectedIndexChanged += new System.EventHandler(this.lvAttPhoto_SelectedIndexChanged);
            // 
            // colIndex
            // 
            this.colIndex.Text = "Index";
            // 
            // colAttphotoName
            // 
            this.colAttphotoName.Text = "AttPhotoName";
            this.colAttphotoName.Width = 198;
            // 
            // colPhotoType
            // 
            this.colPhotoType.Text = "Type";
            this.colPhotoType.Width = 100;
            // 
            // colSize
            // 
            this.colSize.Text = "Size";
            this.colSize.Width = 100;
            // 
            // picAttpho
            // 
            this.picAttpho.Image = ((System.Drawing.Image)(resources.GetObject("picAttpho.Image")));
            this.picAttpho.Location = new System.Drawing.Point(8, 41);
            this.picAttpho.Name = "picAttpho";
            this.picAttpho.Size = new System.Drawing.Size(192, 211);
            this.picAttpho.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.picAttpho.TabIndex = 2;
            this.picAttpho.TabStop = false;
            this.picAttpho.Click += new System.EventHandler(this.picAttpho_Click);
            // 
            // labPhotoName
            // 
            this.labPhotoName.AutoSize = true;
            this.labPhotoName.Location = new System.Drawing.Point(6, 255);
            this.labPhotoName.Name = "labPhotoName";
            this.labPhotoName.Size = new System.Drawing.Size(87, 13);
            this.labPhotoName.TabIndex = 4;
            this.labPhotoName.Text = "Have no capture";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.lvAttPhoto);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(877, 379);
            this.panel1.TabIndex = 5;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.btnRefresh);
            this.panel2.Controls.Add(this.label7);
            this.panel2.Controls.Add(this.labMsgAtt);
            this.panel2.Controls.Add(this.cmb_DBID);
            this.panel2.Controls.Add(this.label15);
            this.panel2.Controls.Add(this.picAttpho);
            this.panel2.Controls.Add(this.labPhotoName);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel2.Location = new System.Drawing.Point(671, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(206, 379);
            this.panel2.TabIndex = 0;
            this.panel2.Paint += new System.Windows.Forms.PaintEventHandler(this.panel2_Paint);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.ForeColor = System.Drawing.Color.Red;
            this.label7.Location = new System.Drawing.Point(186, 17);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(13, 13);
            this.label7.TabIndex = 158;
            this.label7.Text = "*";
            this.label7.Click += new System.EventHandler(this.label7_Click);
            // 
            // labMsgAtt
            // 
            this.labMsgAtt.AutoSize = true;
            this.labMsgAtt.ForeColor = System.Drawing.Color.Red;
            this.labMsgAtt.Location = new System.Drawing.Point(6, 351);
            this.labMsgAtt.Name = "labMsgAtt";
            this.labMsgAtt.Size = new System.Drawing.Size(26, 13);
            this.labMsgAtt.TabIndex = 157;
            this.labMsgAtt.Text = "msg";
            this.labMsgAtt.Visible = false;
            // 
            // cmb_DBID
            // 
            this.cmb_DBID.FormattingEnabled = true;
            this.cmb_DBID.Location = new System.Drawing.Point(79, 14);
            this.cmb_DBID.Name = "cmb_DBID";
            this.cmb_DBID.Size = new System.Drawing.Size(101, 21);
            this.cmb_DBID.TabIndex = 156;
            this.cmb_DBID.SelectedIndexChanged += new System.EventHandler(this.cmb_DBID_SelectedIndexChanged);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(6, 17);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(60, 13);
            this.label15.TabIndex = 155;
            this.label15.Text = "Database :";
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(9, 294);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(157, 25);
            this.btnRefresh.TabIndex = 159;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // AttphotoMngTab
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "AttphotoMngTab";
            this.Size = new System.Drawing.Size(877, 379);
            this.Load += new System.EventHandler(this.AttphotoMngTab_Load);
            ((System.ComponentModel.ISupportInitialize)(this.picAttpho)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ListView lvAttPhoto;
        private System.Windows.Forms.ColumnHeader colIndex;
        private System.Windows.Forms.ColumnHeader colAttphotoName;
        private System.Windows.Forms.PictureBox picAttpho;
        private System.Windows.Forms.Label labPhotoName;
        private System.Windows.Forms.ColumnHeader colPhotoType;
        private System.Windows.Forms.ColumnHeader colSize;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ComboBox cmb_DBID;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label labMsgAtt;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Button btnRefresh;
    }
}
