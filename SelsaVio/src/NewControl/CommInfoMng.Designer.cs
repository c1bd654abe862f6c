namespace SelsaVio.NewControl
{
    partial class CommInfoMng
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
            this.btClear = new System.Windows.Forms.Button();
            this.btPause = new System.Windows.Forms.Button();
            this.labVersion = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.rtbCommInfo = new System.Windows.Forms.RichTextBox();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // btClear
            // 
            this.btClear.Location = new System.Drawing.Point(24, 3);
            this.btClear.Name = "btClear";
            this.btClear.Size = new System.Drawing.Size(75, 25);
            this.btClear.TabIndex = 1;
            this.btClear.Text = "Clear";
            this.btClear.UseVisualStyleBackColor = true;
            this.btClear.Click += new System.EventHandler(this.btClear_Click);
            // 
            // btPause
            // 
            this.btPause.Location = new System.Drawing.Point(105, 3);
            this.btPause.Name = "btPause";
            this.btPause.Size = new System.Drawing.Size(75, 25);
            this.btPause.TabIndex = 2;
            this.btPause.Text = "Pause";
            this.btPause.UseVisualStyleBackColor = true;
            this.btPause.Click += new System.EventHandler(this.btPause_Click);
            // 
            // labVersion
            // 
            this.labVersion.AutoSize = true;
            this.labVersion.Location = new System.Drawing.Point(390, 9);
            this.labVersion.Name = "labVersion";
            this.labVersion.Size = new System.Drawing.Size(42, 13);
            this.labVersion.TabIndex = 3;
            this.labVersion.Text = "Version";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btPause);
            this.panel1.Controls.Add(this.labVersion);
            this.panel1.Controls.Add(this.btClear);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 148);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(882, 36);
            this.panel1.TabIndex = 4;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.rtbCommInfo);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(882, 148);
            this.panel2.TabIndex = 5;
            // 
            // rtbCommInfo
            // 
            this.rtbCommInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rtbCommInfo.Location = new System.Drawing.Point(0, 0);
            this.rtbCommInfo.Name = "rtbCommInfo";
            this.rtbCommInfo.ReadOnly = true;
            this.rtbCommInfo.Size = new System.Drawing.Size(882, 148);
            this.rtbCommInfo.TabIndex = 1;
            this.rtbCommInfo.Text = "";
            // 
            // CommInfoMng
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "CommInfoMng";
            this.Size = new System.Drawing.Size(882, 184);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btClear;
        private System.Windows.Forms.Button btPause;
        private System.Windows.Forms.Label labVersion;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.RichTextBox rtbCommInfo;
    }
}
