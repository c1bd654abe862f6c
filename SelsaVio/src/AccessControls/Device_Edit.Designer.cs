namespace AccessControls
{
    partial class Device_Edit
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.labDBID = new System.Windows.Forms.Label();
            this.txtDBID = new System.Windows.Forms.TextBox();
            this.labDevName = new System.Windows.Forms.Label();
            this.txtDevName = new System.Windows.Forms.TextBox();
            this.labDevSN = new System.Windows.Forms.Label();
            this.txtDevSN = new System.Windows.Forms.TextBox();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // labDBID
            // 
            this.labDBID.Location = new System.Drawing.Point(12, 15);
            this.labDBID.Name = "labDBID";
            this.labDBID.Size = new System.Drawing.Size(110, 13);
            this.labDBID.TabIndex = 0;
            this.labDBID.Text = "Database ID";
            // 
            // txtDBID
            // 
            this.txtDBID.Location = new System.Drawing.Point(130, 12);
            this.txtDBID.Name = "txtDBID";
            this.txtDBID.Size = new System.Drawing.Size(200, 20);
            this.txtDBID.TabIndex = 1;
            // 
            // labDevName
            // 
            this.labDevName.Location = new System.Drawing.Point(12, 41);
            this.labDevName.Name = "labDevName";
            this.labDevName.Size = new System.Drawing.Size(110, 13);
            this.labDevName.TabIndex = 2;
            this.labDevName.Text = "Device name";
            // 
            // txtDevName
            // 
            this.txtDevName.Location = new System.Drawing.Point(130, 38);
            this.txtDevName.Name = "txtDevName";
            this.txtDevName.Size = new System.Drawing.Size(200, 20);
            this.txtDevName.TabIndex = 3;
            // 
            // labDevSN
            // 
            this.labDevSN.Location = new System.Drawing.Point(12, 67);
            this.labDevSN.Name = "labDevSN";
            this.labDevSN.Size = new System.Drawing.Size(110, 13);
            this.labDevSN.TabIndex = 4;
            this.labDevSN.Text = "Serial number";
            // 
            // txtDevSN
            // 
            this.txtDevSN.Location = new System.Drawing.Point(130, 64);
            this.txtDevSN.Name = "txtDevSN";
            this.txtDevSN.Size = new System.Drawing.Size(200, 20);
            this.txtDevSN.TabIndex = 5;
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(174, 98);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 6;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(255, 98);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 7;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // Device_Edit
            // 
            this.AcceptButton = this.btnSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(345, 133);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.txtDevSN);
            this.Controls.Add(this.labDevSN);
            this.Controls.Add(this.txtDevName);
            this.Controls.Add(this.labDevName);
            this.Controls.Add(this.txtDBID);
            this.Controls.Add(this.labDBID);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Device_Edit";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Device";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.Windows.Forms.Label labDBID;
        private System.Windows.Forms.TextBox txtDBID;
        private System.Windows.Forms.Label labDevName;
        private System.Windows.Forms.TextBox txtDevName;
        private System.Windows.Forms.Label labDevSN;
        private System.Windows.Forms.TextBox txtDevSN;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
    }
}
