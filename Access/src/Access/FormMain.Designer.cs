namespace Access
{
    partial class FormMain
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
            this.ucTimeZone = new Access.UCTimeZone();
            this.SuspendLayout();
            // 
            // ucTimeZone
            // 
            this.ucTimeZone.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucTimeZone.Location = new System.Drawing.Point(0, 0);
            this.ucTimeZone.Name = "ucTimeZone";
            this.ucTimeZone.Size = new System.Drawing.Size(816, 616);
            this.ucTimeZone.TabIndex = 0;
            // 
            // FormMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(816, 616);
            this.Controls.Add(this.ucTimeZone);
            this.Name = "FormMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Access";
            this.ResumeLayout(false);

        }

        private Access.UCTimeZone ucTimeZone;
    }
}
