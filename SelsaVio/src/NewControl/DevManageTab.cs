/*
 * Fills a 14-column device list from the database picked in cmb_DBID. btnGetAllDev_Click runs the
 * DeviceDal query, clears the list and passes each device to lstDevMsgDeviceUpd with bUpdate
 * false, so every device gets a new row. Because lstDevMsgDeviceUpd is public, other code can pass
 * true to refresh the row whose SN matches. LoadLng replaces the column and button captions with
 * text from a language file. Clearing empties only the view and leaves the database unchanged.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Dal;
using Model;

namespace SelsaVio.NewControl
{
    /// <summary>
    /// Lists the devices of the chosen database with their push settings. A device that syncs
    /// with the server refreshes its row, or gets a new one when it is not listed yet.
    /// </summary>
    public partial class DevManageTab : UserControl
    {
        public DevManageTab()
        {
            InitializeComponent();
            // The database list is filled here at construction. No Load handler is wired in the
            // designer, so only the asterisk click refills it later.
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }

        public void LoadLng(string langPath)
        {
            try
            {
                // The path is resolved against the current directory. If a read fails, captions
                // set before the failure keep their new text and later ones keep the designer
                // text. Indices 0 to 13 follow the AddRange order in InitializeComponent.
                Ini ini = new Ini(Directory.GetCurrentDirectory() + "/" + langPath);
                lvDevice.Columns[0].Text = ini.Read("Device Manage", "colIndex");
                lvDevice.Columns[1].Text = ini.Read("Device Manage", "colDevSN");
                lvDevice.Columns[2].Text = ini.Read("Device Manage", "colDevName");
                lvDevice.Columns[3].Text = ini.Read("Device Manage", "colDevIP");
                lvDevice.Columns[4].Text = ini.Read("Device Manage", "colFirmware");
                lvDevice.Columns[5].Text = ini.Read("Device Manage", "colLastRequest");
                lvDevice.Columns[6].Text = ini.Read("Device Manage", "colAttStamp");
                lvDevice.Columns[7].Text = ini.Read("Device Manage", "colOpStamp");
                lvDevice.Columns[8].Text = ini.Read("Device Manage", "colPhotoStamp");
                lvDevice.Columns[9].Text = ini.Read("Device Manage", "colTransFlag");
                lvDevice.Columns[10].Text = ini.Read("Device Manage", "colRealtime");
                lvDevice.Columns[11].Text = ini.Read("Device Manage", "colDelay");
                lvDevice.Columns[12].Text = ini.Read("Device Manage", "colTransInterval");
                lvDevice.Columns[13].Text = ini.Read("Device Manage", "colTimeZone");
                btnGetAllDev.Text = ini.Read("Device Manage", "btnGetAllDev");
                btnClearDev.Text = ini.Read("Device Manage", "btnClearDev");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// With bUpdate the row of the device's SN is refreshed in place (a new row when it is not
        /// listed); without it a row is always added, as a fresh load does.
        /// </summary>
        public void lstDevMsgDeviceUpd(DeviceModel device, bool bUpdate)
        {
            ListViewItem item = null;
            if (bUpdate)
            {
                foreach (ListViewItem row in lvDevice.Items)
                {
                    // The match is an exact text comparison on column 1. The loop stops at the
                    // first hit, so if two rows share an SN, only the first one is refreshed.
                    if (row.SubItems[1].Text == device.DevSN)
                    {
                        item = row;
                        break;
                    }
                }
            }
            if (item == null)
            {
                // The index is the 1-based position, so a list of 4 rows gets "5". The loop runs
                // once for each column after the first, which is 13 times for 14 columns. That
                // gives the row 14 cells, so the indexed writes to SubItems 1 to 13 below stay in
                // range.
                item = lvDevice.Items.Add((lvDevice.Items.Count + 1).ToString());
                for (int i = 1; i < lvDevice.Columns.Count; i++)
                    item.SubItems.Add("");
            }
            item.SubItems[1].Text = device.DevSN;
            item.SubItems[2].Text = device.DevName;
            item.SubItems[3].Text = device.DevIP;
            item.SubItems[4].Text = device.DevFirmwareVersion;
            // The time is shown day first with a 24-hour clock.
            item.SubItems[5].Text = device.LastRequestTime.ToString("dd/MM/yyyy HH:mm:ss");
            item.SubItems[6].Text = device.ATTLOGStamp;
            item.SubItems[7].Text = device.OPERLOGStamp;
            item.SubItems[8].Text = device.ATTPHOTOStamp;
            item.SubItems[9].Text = device.TransFlag;
            item.SubItems[10].Text = device.Realtime;
            item.SubItems[11].Text = device.Delay;
            // TransInterval is the only field here that is converted with ToString. Every other
            // field is assigned as it is.
            item.SubItems[12].Text = device.TransInterval.ToString();
            item.SubItems[13].Text = device.TimeZone;
        }

        private void btnGetAllDev_Click(object sender, EventArgs e)
        {
            try
            {
                // The query runs before the list is cleared, so a failed query leaves the old rows
                // and shows the full exception text.
                List<DeviceModel> devices = DeviceDal.GetAllList(CommonClass.GetlistDatabaseName(cmb_DBID));
                lvDevice.Items.Clear();
                foreach (DeviceModel device in devices)
                {
                    lstDevMsgDeviceUpd(device, false);
                    // DoEvents after each row keeps the window repainting while a long device list
                    // is added.
                    Application.DoEvents();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load device info error:" + ex.ToString());
            }
        }

        private void btnClearDev_Click(object sender, EventArgs e)
        {
            // Only the rows on screen are removed. The database is not changed.
            lvDevice.Items.Clear();
        }

        private void label7_Click(object sender, EventArgs e)
        {
            // Clicking the red asterisk reloads the database list.
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }
    }
}
