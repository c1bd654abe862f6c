/*
 * Edits one row of a device list in place. The constructor copies sub-items 1 to 3 of the given
 * ListViewItem into the text boxes. Save writes them to the Device table through ServerCatalog,
 * inserting when sub-item 0 reads as ID 0 and updating otherwise. The saved values and the ID are
 * copied back into the item, and the dialog closes with OK, only after the statement succeeds, so
 * the caller's list shows the change.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Dal;

namespace AccessControls
{
    /// <summary>
    /// Adds (ID 0) or edits a device of a device group. The item holds ID, DBID, DevName, DevSN
    /// and Parent_ID, as the device list of the Database Connection window shows them; it shows
    /// the saved values afterwards.
    /// </summary>
    public partial class Device_Edit : Form
    {
        private ListViewItem item;

        public Device_Edit(ListViewItem item)
        {
            InitializeComponent();
            CommonClass.SetFormThems(this);
            this.item = item;
            txtDBID.Text = item.SubItems[1].Text.Trim();
            txtDevName.Text = item.SubItems[2].Text.Trim();
            txtDevSN.Text = item.SubItems[3].Text.Trim();
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // Only the serial number is required; a blank or whitespace-only one stops the save
            // with nothing written.
            if (txtDevSN.Text.Trim() == "")
            {
                MessageBox.Show("Please enter the device serial number");
                return;
            }
            int id = CommonClass.T11.AsIntegerF(item.SubItems[0].Text.Trim());
            // These three values fill the first three ? marks of both statements. The ID, and for
            // an insert the Parent_ID, are appended after them in placeholder order.
            List<object> values = new List<object> { CommonClass.T11.AsIntegerF(txtDBID.Text.Trim()), txtDevName.Text.Trim(), txtDevSN.Text.Trim() };
            try
            {
                if (id == 0)
                {
                    id = CommonClass.T11.AsIntegerF(SqliteHelper2.GetNextID("", "Device", "ID", ""));
                    values.Add(id);
                    // Sub-item 4 gives the parent, and the row is stored as a non-group device
                    // with Is_Active -1, Jet's true.
                    values.Add(CommonClass.T11.AsIntegerF(item.SubItems[4].Text.Trim()));
                    ServerCatalog.Exec("Insert Into [Device]([DBID],[DevName],[DevSN],[ID],[Parent_ID],[Is_Group],[Is_Active]) Values (?,?,?,?,?,0,-1)", values.ToArray());
                }
                else
                {
                    values.Add(id);
                    ServerCatalog.Exec("Update [Device] set [DBID]=?,[DevName]=?,[DevSN]=? where [ID]=?", values.ToArray());
                }
                item.SubItems[0].Text = id.ToString();
                item.SubItems[1].Text = txtDBID.Text.Trim();
                item.SubItems[2].Text = txtDevName.Text.Trim();
                item.SubItems[3].Text = txtDevSN.Text.Trim();
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
