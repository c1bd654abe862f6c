/*
 * Edits one row of the DBList table. A non-zero dbId loads that row's columns into the form. Save
 * writes the fields back by update, or inserts a new row when dbId is 0. The values list is built
 * once in the order of the update's twelve ? marks, so insert and update share it and differ only
 * in what is appended after it. The password is stored as typed, while every other text field is
 * trimmed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Dal;

namespace AccessControls
{
    /// <summary>
    /// Adds (dbId "0") or edits a company database of the DBList tree; a new one goes into the
    /// group groupId.
    /// </summary>
    public partial class User_Edit : Form
    {
        private int dbId;
        private int groupId;

        public User_Edit(string dbId, string groupId)
        {
            InitializeComponent();
            CommonClass.SetFormThems(this);
            this.dbId = CommonClass.T11.AsIntegerF(dbId.Trim());
            this.groupId = CommonClass.T11.AsIntegerF(groupId.Trim());
            // With dbId 0 the form starts empty for a new entry.
            if (this.dbId != 0)
                LoadDB();
        }

        private void LoadDB()
        {
            DataTable dt = ServerCatalog.Open("Select * From [DBList] where [DBID]=?", dbId);
            // A DBID with no row leaves the fields empty; only the first matching row is used.
            if (dt.Rows.Count == 0)
                return;
            DataRow dr = dt.Rows[0];
            txtCompany.Text = CommonClass.T11.AsstringF(dr["Company"]);
            txtDBName.Text = CommonClass.T11.AsstringF(dr["DBName"]);
            chISAccess.Checked = CommonClass.T11.AsBooleanF(dr["ISAccess"]);
            txtAccessPath.Text = CommonClass.T11.AsstringF(dr["Access_DBPath"]);
            txtSQLServer.Text = CommonClass.T11.AsstringF(dr["SQL_ServerName"]);
            txtSQLDBName.Text = CommonClass.T11.AsstringF(dr["SQL_DBNAme"]);
            txtSQLUser.Text = CommonClass.T11.AsstringF(dr["SQL_UserID"]);
            txtSQLPassword.Text = CommonClass.T11.AsstringF(dr["SQL_Password"]);
            chStandAlone.Checked = CommonClass.T11.AsBooleanF(dr["IsStandAloneMode"]);
            chActive.Checked = CommonClass.T11.AsBooleanF(dr["ISActive"]);
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // Only the database name is required; every other field may be left blank.
            if (txtDBName.Text.Trim() == "")
            {
                MessageBox.Show("Please enter the database name");
                return;
            }
            // Jet stores true as -1. The connection type follows ISAccess as the catalogue
            // upgrade sets it.
            List<object> values = new List<object> { txtCompany.Text.Trim(), txtDBName.Text.Trim(), chISAccess.Checked ? -1 : 0, txtAccessPath.Text.Trim(),
                txtSQLServer.Text.Trim(), txtSQLDBName.Text.Trim(), txtSQLUser.Text.Trim(), txtSQLPassword.Text,
                chStandAlone.Checked ? -1 : 0, chActive.Checked ? -1 : 0, chISAccess.Checked ? "Access" : "SQLServer", chISAccess.Checked ? 0 : 1 };
            // Checking Access gives ISAccess -1, ConnectionType "Access" and ConnectionTypei 0;
            // leaving it unchecked gives 0, "SQLServer" and 1.
            try
            {
                if (dbId == 0)
                {
                    // -3 to -1 are the catalogue's own rows (Server, the standalone database, the ini's default).
                    dbId = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID("", "DBList", "DBID", "DBID>0"));
                    // DBID and group_Id fill the thirteenth and fourteenth ? marks of the insert,
                    // and ISGroup is written as 0.
                    values.Add(dbId);
                    values.Add(groupId);
                    ServerCatalog.Exec("Insert Into [DBList]([Company],[DBName],[ISAccess],[Access_DBPath],[SQL_ServerName],[SQL_DBNAme],[SQL_UserID],[SQL_Password],"
                        + "[IsStandAloneMode],[ISActive],[ConnectionType],[ConnectionTypei],[DBID],[group_Id],[ISGroup]) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,0)",
                        values.ToArray());
                }
                else
                {
                    // The update leaves group_Id untouched, so an edit keeps the database in its
                    // group; DBID fills the thirteenth ? mark, in the where clause.
                    values.Add(dbId);
                    ServerCatalog.Exec("Update [DBList] set [Company]=?,[DBName]=?,[ISAccess]=?,[Access_DBPath]=?,[SQL_ServerName]=?,[SQL_DBNAme]=?,[SQL_UserID]=?,[SQL_Password]=?,"
                        + "[IsStandAloneMode]=?,[ISActive]=?,[ConnectionType]=?,[ConnectionTypei]=? where [DBID]=?", values.ToArray());
                }
                // The database list is read once and kept; it is read again with this change.
                SqliteHelper2.CachedDBList.Clear();
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                // A failed statement leaves the dialog open with the typed values, and the cached
                // list is not cleared.
                MessageBox.Show(ex.Message);
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
