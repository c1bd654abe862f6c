namespace Access
{
    partial class UCTimeZone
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            this.lblModuleName = new System.Windows.Forms.Label();
            this.pnlData = new System.Windows.Forms.Panel();
            this.dgvTimeZone = new System.Windows.Forms.DataGridView();
            this.col_Date = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colTime1_StartTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colcolTime1_EndTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colTime2_StartTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colTime2_EndTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colTime3_StartTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colTime3_EndTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlTop = new System.Windows.Forms.Panel();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.pB_Set = new System.Windows.Forms.PictureBox();
            this.labMsgAtt = new System.Windows.Forms.Label();
            this.cmb_DBID = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.cb_Name = new BaseControl.ComboBoxX(this.components);
            this.btn_Delete = new System.Windows.Forms.Button();
            this.btn_New = new System.Windows.Forms.Button();
            this.label_Name = new BaseControl.LabelX(this.components);
            this.label1 = new System.Windows.Forms.Label();
            this.btn_Save = new System.Windows.Forms.Button();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewImageColumn1 = new System.Windows.Forms.DataGridViewImageColumn();
            this.pnlData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvTimeZone)).BeginInit();
            this.pnlTop.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pB_Set)).BeginInit();
            this.SuspendLayout();
            // 
            // lblModuleName
            // 
            this.lblModuleName.AutoSize = true;
            this.lblModuleName.Font = new System.Drawing.Font("Arial", 12F);
            this.lblModuleName.Location = new System.Drawing.Point(12, 13);
            this.lblModuleName.Name = "lblModuleName";
            this.lblModuleName.Size = new System.Drawing.Size(77, 18);
            this.lblModuleName.TabIndex = 2;
            this.lblModuleName.Text = "TimeZone";
            this.lblModuleName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // pnlData
            // 
            this.pnlData.Controls.Add(this.dgvTimeZone);
            this.pnlData.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlData.Location = new System.Drawing.Point(0, 75);
            this.pnlData.Name = "pnlData";
            this.pnlData.Size = new System.Drawing.Size(816, 541);
            this.pnlData.TabIndex = 5;
            // 
            // dgvTimeZone
            // 
            this.dgvTimeZone.AllowUserToAddRows = false;
            this.dgvTimeZone.AllowUserToDeleteRows = false;
            this.dgvTimeZone.AllowUserToResizeRows = false;
            this.dgvTimeZone.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvTimeZone.BackgroundColor = System.Drawing.Color.White;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Arial", 9F);
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(229, 253, 250);
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvTimeZone.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvTimeZone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvTimeZone.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.col_Date,
            this.colTime1_StartTime,
            this.colcolTime1_EndTime,
            this.colTime2_StartTime,
            this.colTime2_EndTime,
            this.colTime3_StartTime,
            this.colTime3_EndTime});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Arial", 9F);
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(229, 253, 250);
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvTimeZone.DefaultCellStyle = dataGridViewCellStyle2;
            this.dgvTimeZone.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvTimeZone.Location = new System.Drawing.Point(0, 0);
            this.dgvTimeZone.MultiSelect = false;
            this.dgvTimeZone.Name = "dgvTimeZone";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Arial", 9F);
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvTimeZone.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dgvTimeZone.RowHeadersVisible = false;
            this.dgvTimeZone.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvTimeZone.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            this.dgvTimeZone.RowTemplate.DefaultCellStyle.Font = new System.Drawing.Font("SimSun", 15F);
            this.dgvTimeZone.RowTemplate.Height = 34;
            this.dgvTimeZone.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvTimeZone.Size = new System.Drawing.Size(816, 541);
            this.dgvTimeZone.TabIndex = 3;
            this.dgvTimeZone.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvTimeZone_CellValueChanged);
            // 
            // col_Date
            // 
            this.col_Date.DataPropertyName = "name";
            this.col_Date.HeaderText = "Date";
            this.col_Date.Name = "col_Date";
            // 
            // colTime1_StartTime
            // 
            this.colTime1_StartTime.DataPropertyName = "times1";
            this.colTime1_StartTime.FillWeight = 87.05584F;
            this.colTime1_StartTime.HeaderText = "Time1_StartTime";
            this.colTime1_StartTime.Name = "colTime1_StartTime";
            // 
            // colcolTime1_EndTime
            // 
            this.colcolTime1_EndTime.DataPropertyName = "timee1";
            dataGridViewCellStyle4.Format = "yyyy-MM-dd HH:mm:ss";
            this.colcolTime1_EndTime.DefaultCellStyle = dataGridViewCellStyle4;
            this.colcolTime1_EndTime.FillWeight = 87.05584F;
            this.colcolTime1_EndTime.HeaderText = "Time1_EndTime";
            this.colcolTime1_EndTime.Name = "colcolTime1_EndTime";
            // 
            // colTime2_StartTime
            // 
            this.colTime2_StartTime.DataPropertyName = "times2";
            this.colTime2_StartTime.FillWeight = 87.05584F;
            this.colTime2_StartTime.HeaderText = "Time2_StartTime";
            this.colTime2_StartTime.Name = "colTime2_StartTime";
            // 
            // colTime2_EndTime
            // 
            this.colTime2_EndTime.DataPropertyName = "timee2";
            this.colTime2_EndTime.FillWeight = 87.05584F;
            this.colTime2_EndTime.HeaderText = "Time2_EndTime";
            this.colTime2_EndTime.Name = "colTime2_EndTime";
            // 
            // colTime3_StartTime
            // 
            this.colTime3_StartTime.DataPropertyName = "times3";
            this.colTime3_StartTime.FillWeight = 87.05584F;
            this.colTime3_StartTime.HeaderText = "Time3_StartTime";
            this.colTime3_StartTime.Name = "colTime3_StartTime";
            // 
            // colTime3_EndTime
            // 
            this.colTime3_EndTime.DataPropertyName = "timee3";
            this.colTime3_EndTime.FillWeight = 87.05584F;
            this.colTime3_EndTime.HeaderText = "Time3_EndTime";
            this.colTime3_EndTime.Name = "colTime3_EndTime";
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.btnRefresh);
            this.pnlTop.Controls.Add(this.pB_Set);
            this.pnlTop.Controls.Add(this.labMsgAtt);
            this.pnlTop.Controls.Add(this.cmb_DBID);
            this.pnlTop.Controls.Add(this.label15);
            this.pnlTop.Controls.Add(this.cb_Name);
            this.pnlTop.Controls.Add(this.btn_Delete);
            this.pnlTop.Controls.Add(this.btn_New);
            this.pnlTop.Controls.Add(this.label_Name);
            this.pnlTop.Controls.Add(this.label1);
            this.pnlTop.Controls.Add(this.btn_Save);
            this.pnlTop.Controls.Add(this.lblModuleName);
            this.pnlTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTop.Location = new System.Drawing.Point(0, 0);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(816, 75);
            this.pnlTop.TabIndex = 3;
            // 
            // btnRefresh
            // 
            this.btnRefresh.BackColor = System.Drawing.Color.FromArgb(37, 190, 167);
            this.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnRefresh.Font = new System.Drawing.Font("Arial", 12F);
            this.btnRefresh.ForeColor = System.Drawing.Color.White;
            this.btnRefresh.ImageIndex = 3;
            this.btnRefresh.Location = new System.Drawing.Point(478, 6);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(79, 33);
            this.btnRefresh.TabIndex = 172;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.UseVisualStyleBackColor = false;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // pB_Set
            // 
            this.pB_Set.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pB_Set.Image = global::Access.Properties.Resources.set_u;
            this.pB_Set.Location = new System.Drawing.Point(394, 10);
            this.pB_Set.Name = "pB_Set";
            this.pB_Set.Size = new System.Drawing.Size(26, 20);
            this.pB_Set.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pB_Set.TabIndex = 170;
            this.pB_Set.TabStop = false;
            this.pB_Set.Click += new System.EventHandler(this.pB_Set_Click);
            // 
            // labMsgAtt
            // 
            this.labMsgAtt.AutoSize = true;
            this.labMsgAtt.ForeColor = System.Drawing.Color.Red;
            this.labMsgAtt.Location = new System.Drawing.Point(436, 44);
            this.labMsgAtt.Name = "labMsgAtt";
            this.labMsgAtt.Size = new System.Drawing.Size(25, 13);
            this.labMsgAtt.TabIndex = 169;
            this.labMsgAtt.Text = "___";
            // 
            // cmb_DBID
            // 
            this.cmb_DBID.FormattingEnabled = true;
            this.cmb_DBID.Location = new System.Drawing.Point(271, 9);
            this.cmb_DBID.Name = "cmb_DBID";
            this.cmb_DBID.Size = new System.Drawing.Size(121, 21);
            this.cmb_DBID.TabIndex = 168;
            this.cmb_DBID.SelectedIndexChanged += new System.EventHandler(this.cmb_DBID_SelectedIndexChanged);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(207, 12);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(60, 13);
            this.label15.TabIndex = 167;
            this.label15.Text = "Database :";
            // 
            // cb_Name
            // 
            this.cb_Name.FormattingEnabled = true;
            this.cb_Name.Location = new System.Drawing.Point(271, 36);
            this.cb_Name.Name = "cb_Name";
            this.cb_Name.Size = new System.Drawing.Size(159, 21);
            this.cb_Name.TabIndex = 73;
            this.cb_Name.SelectedIndexChanged += new System.EventHandler(this.cb_Name_SelectedIndexChanged);
            // 
            // btn_Delete
            // 
            this.btn_Delete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_Delete.BackColor = System.Drawing.Color.FromArgb(37, 190, 167);
            this.btn_Delete.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btn_Delete.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_Delete.Font = new System.Drawing.Font("Arial", 12F);
            this.btn_Delete.ForeColor = System.Drawing.Color.White;
            this.btn_Delete.Location = new System.Drawing.Point(733, 5);
            this.btn_Delete.Name = "btn_Delete";
            this.btn_Delete.Size = new System.Drawing.Size(75, 33);
            this.btn_Delete.TabIndex = 72;
            this.btn_Delete.Text = "Delete";
            this.btn_Delete.UseVisualStyleBackColor = false;
            this.btn_Delete.Click += new System.EventHandler(this.btn_Delete_Click);
            // 
            // btn_New
            // 
            this.btn_New.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_New.BackColor = System.Drawing.Color.FromArgb(37, 190, 167);
            this.btn_New.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btn_New.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_New.Font = new System.Drawing.Font("Arial", 12F);
            this.btn_New.ForeColor = System.Drawing.Color.White;
            this.btn_New.Location = new System.Drawing.Point(563, 5);
            this.btn_New.Name = "btn_New";
            this.btn_New.Size = new System.Drawing.Size(75, 33);
            this.btn_New.TabIndex = 71;
            this.btn_New.Text = "New";
            this.btn_New.UseVisualStyleBackColor = false;
            this.btn_New.Click += new System.EventHandler(this.btn_New_Click);
            // 
            // label_Name
            // 
            this.label_Name.AutoSize = true;
            this.label_Name.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label_Name.Location = new System.Drawing.Point(136, 37);
            this.label_Name.Name = "label_Name";
            this.label_Name.Size = new System.Drawing.Size(131, 18);
            this.label_Name.TabIndex = 70;
            this.label_Name.Text = "Time Zone Name:";
            // 
            // label1
            // 
            this.label1.BackColor = System.Drawing.Color.FromArgb(37, 190, 167);
            this.label1.Font = new System.Drawing.Font("Arial", 9F);
            this.label1.Location = new System.Drawing.Point(0, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(3, 22);
            this.label1.TabIndex = 68;
            this.label1.Text = " ";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btn_Save
            // 
            this.btn_Save.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_Save.BackColor = System.Drawing.Color.FromArgb(37, 190, 167);
            this.btn_Save.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btn_Save.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_Save.Font = new System.Drawing.Font("Arial", 12F);
            this.btn_Save.ForeColor = System.Drawing.Color.White;
            this.btn_Save.Location = new System.Drawing.Point(648, 5);
            this.btn_Save.Name = "btn_Save";
            this.btn_Save.Size = new System.Drawing.Size(75, 33);
            this.btn_Save.TabIndex = 67;
            this.btn_Save.Text = "Save";
            this.btn_Save.UseVisualStyleBackColor = false;
            this.btn_Save.Click += new System.EventHandler(this.btn_Apply_Click);
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.dataGridViewTextBoxColumn1.DataPropertyName = "name";
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            this.dataGridViewTextBoxColumn1.DefaultCellStyle = dataGridViewCellStyle5;
            this.dataGridViewTextBoxColumn1.FillWeight = 106.599F;
            this.dataGridViewTextBoxColumn1.Frozen = true;
            this.dataGridViewTextBoxColumn1.HeaderText = "Index";
            this.dataGridViewTextBoxColumn1.MinimumWidth = 30;
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.Width = 50;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.DataPropertyName = "LTime";
            dataGridViewCellStyle6.Format = "yyyy-MM-dd HH:mm:ss";
            this.dataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle6;
            this.dataGridViewTextBoxColumn2.FillWeight = 98.90017F;
            this.dataGridViewTextBoxColumn2.HeaderText = "Time";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.Width = 120;
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.DataPropertyName = "LTypeName";
            dataGridViewCellStyle7.Format = "yyyy-MM-dd HH:mm:ss";
            this.dataGridViewTextBoxColumn3.DefaultCellStyle = dataGridViewCellStyle7;
            this.dataGridViewTextBoxColumn3.FillWeight = 98.90017F;
            this.dataGridViewTextBoxColumn3.HeaderText = "Type";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            this.dataGridViewTextBoxColumn3.Visible = false;
            this.dataGridViewTextBoxColumn3.Width = 120;
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.DataPropertyName = "Content";
            this.dataGridViewTextBoxColumn4.FillWeight = 98.90017F;
            this.dataGridViewTextBoxColumn4.HeaderText = "Content";
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn4.ReadOnly = true;
            this.dataGridViewTextBoxColumn4.Width = 300;
            // 
            // dataGridViewTextBoxColumn5
            // 
            this.dataGridViewTextBoxColumn5.DataPropertyName = "DataOrigin";
            this.dataGridViewTextBoxColumn5.FillWeight = 98.90017F;
            this.dataGridViewTextBoxColumn5.HeaderText = "DataOrigin";
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            this.dataGridViewTextBoxColumn5.ReadOnly = true;
            this.dataGridViewTextBoxColumn5.Width = 115;
            // 
            // dataGridViewTextBoxColumn6
            // 
            this.dataGridViewTextBoxColumn6.DataPropertyName = "CmdId";
            this.dataGridViewTextBoxColumn6.FillWeight = 98.90017F;
            this.dataGridViewTextBoxColumn6.HeaderText = "CmdId";
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            this.dataGridViewTextBoxColumn6.ReadOnly = true;
            this.dataGridViewTextBoxColumn6.Width = 115;
            // 
            // dataGridViewTextBoxColumn7
            // 
            this.dataGridViewTextBoxColumn7.DataPropertyName = "Additional";
            this.dataGridViewTextBoxColumn7.FillWeight = 98.90017F;
            this.dataGridViewTextBoxColumn7.HeaderText = "Additional";
            this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
            this.dataGridViewTextBoxColumn7.ReadOnly = true;
            this.dataGridViewTextBoxColumn7.Width = 115;
            // 
            // dataGridViewImageColumn1
            // 
            this.dataGridViewImageColumn1.HeaderText = "Status";
            this.dataGridViewImageColumn1.Image = global::Access.Properties.Resources.imgDevStatus1;
            this.dataGridViewImageColumn1.Name = "dataGridViewImageColumn1";
            this.dataGridViewImageColumn1.Width = 50;
            // 
            // UCTimeZone
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlData);
            this.Controls.Add(this.pnlTop);
            this.Name = "UCTimeZone";
            this.Size = new System.Drawing.Size(816, 616);
            this.Load += new System.EventHandler(this.UCTimeZone_Load);
            this.pnlData.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvTimeZone)).EndInit();
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pB_Set)).EndInit();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.DataGridViewImageColumn dataGridViewImageColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.Label lblModuleName;
        private System.Windows.Forms.Panel pnlData;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.DataGridView dgvTimeZone;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
        private System.Windows.Forms.DataGridViewTextBoxColumn col_Date;
        private System.Windows.Forms.DataGridViewTextBoxColumn colTime1_StartTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colcolTime1_EndTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colTime2_StartTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colTime2_EndTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colTime3_StartTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colTime3_EndTime;
        private System.Windows.Forms.PictureBox pB_Set;
    }
}
