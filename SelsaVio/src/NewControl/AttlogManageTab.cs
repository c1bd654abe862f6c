/*
 * Shows attendance logs read from a selected database in a details list view. The constructor and
 * Load fill the database combo box, default time range and device list through CommonClass. Two
 * load buttons query AttLogDal, clear the list and add rows one by one through
 * AddNewAttlogInListview, updating a progress label through FetchDataStart, FetchDataUpdate and
 * FetchDataEnd. Because each row pumps the message loop, the clear button can run mid-load and
 * stop it through the shared flags. LoadLng replaces column and control captions from a language
 * ini file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Dal;
using Model;

namespace SelsaVio.NewControl
{
    public partial class AttlogManageTab : UserControl
    {
        /// <summary>
        /// loadRunning blocks a second load while one runs. This matters because DoEvents lets
        /// button clicks through mid-loop. clearRequested is set by the clear button and polled
        /// once per row.
        /// </summary>
        private string dbName = "";
        /// <summary>
        /// Rows counted by FetchDataUpdate since the last FetchDataStart, shown in the progress
        /// label.
        /// </summary>
        private double stcount = 0;
        private bool clearRequested = false;
        private bool loadRunning = false;
        /// <summary>
        /// Message for blank time boxes; stays empty until LoadLng reads it from the language file.
        /// </summary>
        private string labMsgText = "";

        public AttlogManageTab()
        {
            InitializeComponent();
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }

        private void FetchDataStart()
        {
            stcount = 0;
            labMsgAtt.Visible = true;
            labMsgAtt.Text = "Please Wait getting data";
        }

        /// <summary>
        /// The count is appended with no separator, so after three rows the label reads "Please
        /// Wait getting data3".
        /// </summary>
        private void FetchDataUpdate()
        {
            labMsgAtt.Visible = true;
            stcount++;
            labMsgAtt.Text = "Please Wait getting data" + stcount.ToString();
        }

        private void FetchDataEnd()
        {
            labMsgAtt.Visible = true;
            labMsgAtt.Text = "Getting data Done" + stcount.ToString();
        }

        /// <summary>
        /// Columns are set by position in the order the designer adds them; positions 6 and 9 both
        /// read the "colAttState" key and 7 and 10 both read "colVerifyMode". Any exception, such
        /// as a missing file, is shown in a message box and captions already set stay changed.
        /// </summary>
        public void LoadLng(string langPath)
        {
            try
            {
                Ini ini = new Ini(Directory.GetCurrentDirectory() + "/" + langPath);
                lvAttlogs.Columns[0].Text = ini.Read("AttLog Manage", "colAttIndex");
                lvAttlogs.Columns[1].Text = ini.Read("AttLog Manage", "colDeviceID");
                lvAttlogs.Columns[2].Text = ini.Read("AttLog Manage", "colUserID");
                lvAttlogs.Columns[3].Text = ini.Read("AttLog Manage", "ColUserName");
                lvAttlogs.Columns[4].Text = ini.Read("AttLog Manage", "colAttTime");
                lvAttlogs.Columns[5].Text = ini.Read("AttLog Manage", "colTemprature");
                lvAttlogs.Columns[6].Text = ini.Read("AttLog Manage", "colAttState");
                lvAttlogs.Columns[7].Text = ini.Read("AttLog Manage", "colVerifyMode");
                lvAttlogs.Columns[8].Text = ini.Read("AttLog Manage", "colWorkcode");
                lvAttlogs.Columns[9].Text = ini.Read("AttLog Manage", "colAttState");
                lvAttlogs.Columns[10].Text = ini.Read("AttLog Manage", "colVerifyMode");
                labAttSN.Text = ini.Read("AttLog Manage", "labAttSN");
                labStarttimeAtt.Text = ini.Read("AttLog Manage", "labStarttimeAtt");
                labEndtimeAtt.Text = ini.Read("AttLog Manage", "labEndtimeAtt");
                labUserID.Text = ini.Read("AttLog Manage", "labUserID");
                labMsgText = ini.Read("AttLog Manage", "labMsgAtt1");
                btnClearListAttLog.Text = ini.Read("AttLog Manage", "btnClearListAttLog");
                btnGetAllAttlog.Text = ini.Read("AttLog Manage", "btnGetAllAttlog");
                btnGetPeriodAttLog.Text = ini.Read("AttLog Manage", "btnGetPeriodAttLog");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void GetAllDevSNToCmbo(object sender, EventArgs e)
        {
            // Runs on each drop-down, so the device list is reloaded for whichever database is
            // selected at that moment.
            CommonClass.FillAllDevSNToCmbo(CommonClass.GetlistDatabaseName(cmb_DBID), ref cboAttSN);
        }

        /// <summary>
        /// Fills both time boxes from CommonClass.GetNowDateStr, then refreshes the device list.
        /// </summary>
        private void LoadDefaultData(object sender, EventArgs e)
        {
            int startType = 1;
            int endType = 2;
            txtStarttimeAtt.Text = CommonClass.GetNowDateStr(startType, 0);
            txtEndtimeAtt.Text = CommonClass.GetNowDateStr(endType, 0);
            GetAllDevSNToCmbo(sender, e);
        }

        private void AttlogManageTab_Load(object sender, EventArgs e)
        {
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
            LoadDefaultData(sender, e);
            Control.CheckForIllegalCrossThreadCalls = false;
        }

        public void AddNewAttlogInListview(AttLogModel attlog, bool userRequested = false)
        {
            // While the online view is paused, rows are dropped unless userRequested is true. Both
            // load buttons pass true.
            if (CommonClass.gConnRec.IsPausedOnlineview && !userRequested)
                return;

            // The first cell is a 1-based row number taken from the current count, so the third
            // row added shows "3"; the sub-items follow in the same order as the eleven columns.
            lvAttlogs.Items.Add((lvAttlogs.Items.Count + 1).ToString());
            ListViewItem item = lvAttlogs.Items[lvAttlogs.Items.Count - 1];
            item.SubItems.Add(attlog.DeviceName + "|" + attlog.DeviceID);
            item.SubItems.Add(attlog.PIN);
            item.SubItems.Add(attlog.UserName);
            item.SubItems.Add(attlog.AttTime.ToString("dd/MM/yyyy HH:mm:ss"));
            item.SubItems.Add(attlog.Temprature);
            item.SubItems.Add(attlog.statusstr);
            item.SubItems.Add(attlog.VerifyModeStr);
            item.SubItems.Add(attlog.WorkCode);
            item.SubItems.Add(attlog.Status);
            item.SubItems.Add(attlog.Verify);
            // Pumping the message loop per row lets the list repaint and lets the clear button run
            // during a load.
            Application.DoEvents();
        }

        private void btnGetPeriodAttLog_Click(object sender, EventArgs e)
        {
            if (loadRunning)
                return;
            loadRunning = true;
            CommonClass.gConnRec.IsEnableGetLogCounts = chEnableCalsCount.Checked;
            FetchDataStart();

            string startTime = "";
            string endTime = "";
            string userID = "";
            string devSN = "";
            // Both time boxes must be non-blank; the times go to AttLogDal as trimmed text without
            // being parsed here.
            if (txtStarttimeAtt.Text.Trim() != "" && txtEndtimeAtt.Text.Trim() != "")
            {
                startTime = txtStarttimeAtt.Text.Trim();
                endTime = txtEndtimeAtt.Text.Trim();
                userID = txtUserID.Text.Trim();
                try
                {
                    // Takes the text after the first '|', so "Gate|123" gives "123"; with no '|',
                    // indexing throws, the empty catch swallows it and devSN stays empty.
                    string[] snParts = cboAttSN.Text.Trim().Split('|');
                    devSN = snParts[1];
                }
                catch
                {
                }
            }
            else
            {
                // Releases loadRunning before returning so a later click can start a load.
                labMsgAtt.Visible = true;
                labMsgAtt.Text = labMsgText;
                loadRunning = false;
                return;
            }

            try
            {
                List<AttLogModel> attlogs = AttLogDal.GetAttlogByTime(CommonClass.GetlistDatabaseName(cmb_DBID), startTime, endTime, userID, devSN, chorderbyDevice.Checked, chorderbyuserid.Checked);
                lvAttlogs.Items.Clear();
                for (int i = 0; i < attlogs.Count; i++)
                {
                    // Counted before the clear check, so a stopped load's count includes the row
                    // where it stopped.
                    FetchDataUpdate();
                    if (clearRequested)
                        break;
                    AddNewAttlogInListview(attlogs[i], true);
                    Application.DoEvents();
                }
                FetchDataEnd();
                // Both flags are reset on the success and error paths alike, so a finished or
                // failed load never blocks the next one or leaves a stale stop request.
                clearRequested = false;
                loadRunning = false;
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load attlog info error:" + ex.ToString());
                clearRequested = false;
                loadRunning = false;
            }
        }

        private void btnGetAllAttlog_Click(object sender, EventArgs e)
        {
            if (loadRunning)
                return;
            loadRunning = true;
            CommonClass.gConnRec.IsEnableGetLogCounts = chEnableCalsCount.Checked;
            FetchDataStart();

            try
            {
                string userID = "";
                string devSN = "";
                userID = txtUserID.Text.Trim();
                List<AttLogModel> attlogs;
                try
                {
                    string[] snParts = cboAttSN.Text.Trim().Split('|');
                    devSN = snParts[1];
                }
                catch
                {
                }

                // With no device selected, the overload taking only the database name is used, so
                // the user ID and both order check boxes have no effect.
                if (devSN == "")
                    attlogs = AttLogDal.Get(CommonClass.GetlistDatabaseName(cmb_DBID));
                else
                    attlogs = AttLogDal.Get(CommonClass.GetlistDatabaseName(cmb_DBID), userID, devSN, chorderbyDevice.Checked, chorderbyuserid.Checked);

                lvAttlogs.Items.Clear();
                for (int i = 0; i < attlogs.Count; i++)
                {
                    if (clearRequested)
                        break;
                    AddNewAttlogInListview(attlogs[i], true);
                    Application.DoEvents();
                    // Counted after the row is added, so the final count equals the rows shown.
                    FetchDataUpdate();
                }
                FetchDataEnd();
                clearRequested = false;
                loadRunning = false;
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load Oplog info error:" + ex.ToString());
                clearRequested = false;
                loadRunning = false;
            }
        }

        private void btnClearListLog_Click(object sender, EventArgs e)
        {
            // A running load stops at its next row, and the rows already shown are cleared now.
            // With no load running there is nothing to stop, so the next load is not cut short.
            clearRequested = loadRunning;
            lvAttlogs.Items.Clear();
        }

        private void lvAttlogs_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void panel1_Paint(object sender, PaintEventArgs e)
        {
        }
    }
}
