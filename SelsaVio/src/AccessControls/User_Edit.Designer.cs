namespace AccessControls
{
    partial class User_Edit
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
            this.labCompany = new System.Windows.Forms.Label();
            this.txtCompany = new System.Windows.Forms.TextBox();
            this.labDBName = new System.Windows.Forms.Label();
            this.txtDBName = new System.Windows.Forms.TextBox();
            this.labAccessPath = new System.Windows.Forms.Label();
            this.txtAccessPath = new System.Windows.Forms.TextBox();
            this.labSQLServer = new System.Windows.Forms.Label();
            this.txtSQLServer = new System.Windows.Forms.TextBox();
            this.labSQLDBName = new System.Windows.Forms.Label();
            this.txtSQLDBName = new System.Windows.Forms.TextBox();
            this.labSQLUser = new System.Windows.Forms.Label();
            this.txtSQLUser = new System.Windows.Forms.TextBox();
            this.labSQLPassword = new System.Windows.Forms.Label();
            this.txtSQLPassword = new System.Windows.Forms.TextBox();
            this.chISAccess = new System.Windows.Forms.CheckBox();
            this.chStandAlone = new System.Windows.Forms.CheckBox();
            this.chActive = new System.Windows.Forms.CheckBox();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // labCompany
            // 
            this.labCompany.Location = new System.Drawing.Point(12, 15);
            this.labCompany.Name = "labCompany";
            this.labCompany.Size = new System.Drawing.Size(110, 13);
            this.labCompany.TabIndex = 0;
            this.labCompany.Text = "Company";
            // 
            // txtCompany
            // 
            this.txtCompany.Location = new System.Drawing.Point(130, 12);
            this.txtCompany.Name = "txtCompany";
            this.txtCompany.Size = new System.Drawing.Size(200, 20);
            this.txtCompany.TabIndex = 1;
            // 
            // labDBName
            // 
            this.labDBName.Location = new System.Drawing.Point(12, 41);
            this.labDBName.Name = "labDBName";
            this.labDBName.Size = new System.Drawing.Size(110, 13);
            this.labDBName.TabIndex = 2;
            this.labDBName.Text = "Database name";
            // 
            // txtDBName
            // 
            this.txtDBName.Location = new System.Drawing.Point(130, 38);
            this.txtDBName.Name = "txtDBName";
            this.txtDBName.Size = new System.Drawing.Size(200, 20);
            this.txtDBName.TabIndex = 3;
            // 
            // labAccessPath
            // 
            this.labAccessPath.Location = new System.Drawing.Point(12, 67);
            this.labAccessPath.Name = "labAccessPath";
            this.labAccessPath.Size = new System.Drawing.Size(110, 13);
            this.labAccessPath.TabIndex = 4;
            this.labAccessPath.Text = "Access database path";
            // 
            // txtAccessPath
            // 
            this.txtAccessPath.Location = new System.Drawing.Point(130, 64);
            this.txtAccessPath.Name = "txtAccessPath";
            this.txtAccessPath.Size = new System.Drawing.Size(200, 20);
            this.txtAccessPath.TabIndex = 5;
            // 
            // labSQLServer
            // 
            this.labSQLServer.Location = new System.Drawing.Point(12, 93);
            this.labSQLServer.Name = "labSQLServer";
            this.labSQLServer.Size = new System.Drawing.Size(110, 13);
            this.labSQLServer.TabIndex = 6;
            this.labSQLServer.Text = "SQL Server name";
            // 
            // txtSQLServer
            // 
            this.txtSQLServer.Location = new System.Drawing.Point(130, 90);
            this.txtSQLServer.Name = "txtSQLServer";
            this.txtSQLServer.Size = new System.Drawing.Size(200, 20);
            this.txtSQLServer.TabIndex = 7;
            // 
            // labSQLDBName
            // 
            this.labSQLDBName.Location = new System.Drawing.Point(12, 119);
            this.labSQLDBName.Name = "labSQLDBName";
            this.labSQLDBName.Size = new System.Drawing.Size(110, 13);
            this.labSQLDBName.TabIndex = 8;
            this.labSQLDBName.Text = "SQL database name";
            // 
            // txtSQLDBName
            // 
            this.txtSQLDBName.Location = new System.Drawing.Point(130, 116);
            this.txtSQLDBName.Name = "txtSQLDBName";
            this.txtSQLDBName.Size = new System.Drawing.Size(200, 20);
            this.txtSQLDBName.TabIndex = 9;
            // 
            // labSQLUser
            // 
            this.labSQLUser.Location = new System.Drawing.Point(12, 145);
            this.labSQLUser.Name = "labSQLUser";
            this.labSQLUser.Size = new System.Drawing.Size(110, 13);
            this.labSQLUser.TabIndex = 10;
            this.labSQLUser.Text = "SQL user";
            // 
            // txtSQLUser
            // 
            this.txtSQLUser.Location = new System.Drawing.Point(130, 142);
            this.txtSQLUser.Name = "txtSQLUser";
            this.txtSQLUser.Size = new System.Drawing.Size(200, 20);
            this.txtSQLUser.TabIndex = 11;
            // 
            // labSQLPassword
            // 
            this.labSQLPassword.Location = new System.Drawing.Point(12, 171);
            this.labSQLPassword.Name = "labSQLPassword";
            this.labSQLPassword.Size = new System.Drawing.Size(110, 13);
            this.labSQLPassword.TabIndex = 12;
            this.labSQLPassword.Text = "SQL password";
            // 
            // txtSQLPassword
            // 
            this.txtSQLPassword.Location = new System.Drawing.Point(130, 168);
            this.txtSQLPassword.Name = "txtSQLPassword";
            this.txtSQLPassword.Size = new System.Drawing.Size(200, 20);
            this.txtSQLPassword.TabIndex = 13;
            this.txtSQLPassword.PasswordChar = '*';
            // 
            // chISAccess
            // 
            this.chISAccess.Location = new System.Drawing.Point(130, 194);
            this.chISAccess.Name = "chISAccess";
            this.chISAccess.Size = new System.Drawing.Size(200, 17);
            this.chISAccess.TabIndex = 14;
            this.chISAccess.Text = "Access database";
            this.chISAccess.UseVisualStyleBackColor = true;
            // 
            // chStandAlone
            // 
            this.chStandAlone.Location = new System.Drawing.Point(130, 217);
            this.chStandAlone.Name = "chStandAlone";
            this.chStandAlone.Size = new System.Drawing.Size(200, 17);
            this.chStandAlone.TabIndex = 15;
            this.chStandAlone.Text = "Stand-alone mode";
            this.chStandAlone.UseVisualStyleBackColor = true;
            // 
            // chActive
            // 
            this.chActive.Location = new System.Drawing.Point(130, 240);
            this.chActive.Name = "chActive";
            this.chActive.Size = new System.Drawing.Size(200, 17);
            this.chActive.TabIndex = 16;
            this.chActive.Text = "Active";
            this.chActive.UseVisualStyleBackColor = true;
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(174, 271);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 17;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(255, 271);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 18;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // User_Edit
            // 
            this.AcceptButton = this.btnSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(345, 306);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.chActive);
            this.Controls.Add(this.chStandAlone);
            this.Controls.Add(this.chISAccess);
            this.Controls.Add(this.txtSQLPassword);
            this.Controls.Add(this.labSQLPassword);
            this.Controls.Add(this.txtSQLUser);
            this.Controls.Add(this.labSQLUser);
            this.Controls.Add(this.txtSQLDBName);
            this.Controls.Add(this.labSQLDBName);
            this.Controls.Add(this.txtSQLServer);
            this.Controls.Add(this.labSQLServer);
            this.Controls.Add(this.txtAccessPath);
            this.Controls.Add(this.labAccessPath);
            this.Controls.Add(this.txtDBName);
            this.Controls.Add(this.labDBName);
            this.Controls.Add(this.txtCompany);
            this.Controls.Add(this.labCompany);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "User_Edit";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Database";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.Windows.Forms.Label labCompany;
        private System.Windows.Forms.TextBox txtCompany;
        private System.Windows.Forms.Label labDBName;
        private System.Windows.Forms.TextBox txtDBName;
        private System.Windows.Forms.Label labAccessPath;
        private System.Windows.Forms.TextBox txtAccessPath;
        private System.Windows.Forms.Label labSQLServer;
        private System.Windows.Forms.TextBox txtSQLServer;
        private System.Windows.Forms.Label labSQLDBName;
        private System.Windows.Forms.TextBox txtSQLDBName;
        private System.Windows.Forms.Label labSQLUser;
        private System.Windows.Forms.TextBox txtSQLUser;
        private System.Windows.Forms.Label labSQLPassword;
        private System.Windows.Forms.TextBox txtSQLPassword;
        private System.Windows.Forms.CheckBox chISAccess;
        private System.Windows.Forms.CheckBox chStandAlone;
        private System.Windows.Forms.CheckBox chActive;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
    }
}
