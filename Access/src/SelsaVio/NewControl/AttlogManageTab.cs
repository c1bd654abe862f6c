/*
 * Shows attendance log records in a list view, filled either live through AddNewAttlogInListview
 * or on demand from the Dal layer for a chosen database, device serial, user ID and time range. On
 * load the time boxes are set to cover the current day and the device combo is filled; it is
 * refilled each time its list is opened. Both fetch buttons copy the count checkbox into the
 * shared gConnRec state, query AttLogDal, clear the list and append rows one by one. Around that
 * loop they call FetchDataStart, FetchDataUpdate per row and FetchDataEnd, so the red status label
 * shows a running count. LoadLng replaces header, label and button text from an INI file.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Net.Sockets;
using Dal;
using Model;
using System.IO;



namespace SelsaVio.NewControl
{
    public partial class AttlogManageTab : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Resets the row counter and builds the designer controls before handing cmb_DBID by ref
        /// to the shared Dal helper, so InitializeComponent has to run first or the combo would not
        /// exist yet.
        /// </summary>
        public AttlogManageTab()
        {
            stcount = 0;
            InitializeComponent();
            Dal.CommonClass.listDataFillDatabase("",ref cmb_DBID ,true,"");
        }
        private string dbName = "";
        #region Get Att Log

        /// <summary>
        /// Number of rows appended during the current fetch. FetchDataStart zeroes it,
        /// FetchDataUpdate adds one per row and FetchDataEnd shows the total, so three rows leave a
        /// label ending in 3.
        /// </summary>
        private double stcount = 0;
        private void FetchDataStart()
        {
            stcount = 0;
            labMsgAtt.Visible = true;
            this.labMsgAtt.Text = "Please Wait getting data";
        }
        private void FetchDataUpdate()
        {
            labMsgAtt.Visible = true;
            stcount++;
            this.labMsgAtt.Text = "Please Wait getting data" +stcount.ToString();
        }
        private void FetchDataEnd()
        {
            labMsgAtt.Visible = true;
            this.labMsgAtt.Text = "Getting data Done" + stcount.ToString();
        }
        //多语言
        public void LoadLng(string langPath)
        {
            try
            {
                // Every entry is read from the "AttLog Manage" section of the INI file at the
                // working directory joined with langPath by a "/".
                Dal.Ini lng = new Dal.Ini(Directory.GetCurrentDirectory() + "/" + langPath);
                this.lvAttlogs.Columns[0].Text = lng.Read("AttLog Manage", "colAttIndex");
                this.lvAttlogs.Columns[1].Text = lng.Read("AttLog Manage", "colDeviceID");
                this.lvAttlogs.Columns[2].Text = lng.Read("AttLog Manage", "colUserID");
                this.lvAttlogs.Columns[3].Text = lng.Read("AttLog Manage", "ColUserName");
                this.lvAttlogs.Columns[4].Text = lng.Read("AttLog Manage", "colAttTime");
                this.lvAttlogs.Columns[5].Text = lng.Read("AttLog Manage", "colTemprature");
                this.lvAttlogs.Columns[6].Text = lng.Read("AttLog Manage", "colAttState");
                this.lvAttlogs.Columns[7].Text = lng.Read("AttLog Manage", "colVerifyMode");
                this.lvAttlogs.Columns[8].Text = lng.Read("AttLog Manage", "colWorkcode");

                // Columns 9 and 10 read the same keys as columns 6 and 7, so each duplicated
                // header pair shows the same text.
                this.lvAttlogs.Columns[9].Text = lng.Read("AttLog Manage", "colAttState");
                this.lvAttlogs.Columns[10].Text = lng.Read("AttLog Manage", "colVerifyMode");

                this.labAttSN.Text = lng.Read("AttLog Manage", "labAttSN");
                this.labStarttimeAtt.Text = lng.Read("AttLog Manage", "labStarttimeAtt");
                this.labEndtimeAtt.Text = lng.Read("AttLog Manage", "labEndtimeAtt");
                this.labUserID.Text = lng.Read("AttLog Manage", "labUserID");

                // Not displayed here; btnGetPeriodAttLog_Click shows it when a time box is blank,
                // and until LoadLng runs the field keeps its initializer.
                labMsgText = lng.Read("AttLog Manage", "labMsgAtt1");
                this.btnClearListAttLog.Text = lng.Read("AttLog Manage", "btnClearListAttLog");
                this.btnGetAllAttlog.Text = lng.Read("AttLog Manage", "btnGetAllAttlog");
                this.btnGetPeriodAttLog.Text = lng.Read("AttLog Manage", "btnGetPeriodAttLog");
            }
            catch (System.Exception ex)
            {
                // If any read throws, the assignments after it are skipped and only the exception
                // message is shown.
                MessageBox.Show(ex.Message);
            }
        }

        private string labMsgText = "";

    
        /// <summary>
        /// Wired to the SN combo's DropDown event, so the device list is reloaded from whichever
        /// database cmb_DBID currently names each time the list opens; LoadDefaultData also calls
        /// it once on load.
        /// </summary>
        private void GetAllDevSNToCmbo(object sender, System.EventArgs e)
        {
           
            Dal.CommonClass.FillAllDevSNToCmbo(Dal.CommonClass.GetlistDatabaseName(cmb_DBID),ref cboAttSN);
        }

        /// <summary>
        /// Builds a time string for today: flag 1 gives the day at 00:00:00, flag 2 the same day at
        /// 23:59:59, and any other value a fixed literal. Month and day are not zero-padded, so a
        /// single-digit month is printed as one digit.
        /// </summary>
        private string GetNowDateStr(int flag)
        {
            string date = "";

            int flagh = 1;
            int flagb = 2;


            int year = System.DateTime.Now.Year;
            int month = System.DateTime.Now.Month;
            int day = System.DateTime.Now.Day;


            if (flag == flagh)
            {
                date = year.ToString() + "-" + month.ToString() + "-" + day.ToString() + " " + "00:00:00"; 
            }
            else if (flag == flagb)
            {
                date = year.ToString() + "-" + month.ToString() + "-" + day.ToString() + " " + "23:59:59";
            }
            else
            {
                date = "2015-02-03 00:00:00";
            }

            return date;
        }

        /// <summary>
        /// Runs from the Load handler and overwrites the designer's preset time boxes with today's
        /// full range, then fills the SN combo.
        /// </summary>
        private void LoadDefaultData(object sender, System.EventArgs e)
        {

            int flagh = 1;
            int flagb = 2;

            txtStarttimeAtt.Text = GetNowDateStr(flagh);
            txtEndtimeAtt.Text = GetNowDateStr(flagb);
            GetAllDevSNToCmbo(sender, e);

        }

        private void AttlogManageTab_Load(object sender, EventArgs e)
        {
            LoadDefaultData(sender, e);
            Control.CheckForIllegalCrossThreadCalls = false;
        }
        /// <summary>
        /// Incoming punches are dropped while the online view is paused, unless userRequested is true.
        /// </summary>
        public void AddNewAttlogInListview(Model.AttLogModel attlog,bool userRequested = false)
        {
            if (Dal.CommonClass.gConnRec.IsPausedOnlineview && userRequested==false)
                return;
            // The item text is a 1-based row number taken from the current count, so numbering
            // restarts at 1 after a clear. Sub-items follow the designer's column order: device ID
            // and name joined by "|", PIN, name, time as dd/MM/yyyy HH:mm:ss, temperature, status
            // text, verify text, work code, then raw status and verify, eleven columns in all.
            lvAttlogs.Items.Add((this.lvAttlogs.Items.Count + 1).ToString());
            lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.DeviceID + "|" + attlog.DeviceName);
            lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.PIN);
		    lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.UserName);
		    lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.AttTime.ToString("dd/MM/yyyy HH:mm:ss"));
		    lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.Temprature);
		    lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.statusstr);
		    lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.VerifyModeStr);
            lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.WorkCode);

            lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.Status);
            lvAttlogs.Items[lvAttlogs.Items.Count - 1].SubItems.Add(attlog.Verify);


            // Pumps pending messages so the list repaints while many rows are appended on the UI
            // thread.
            System.Windows.Forms.Application.DoEvents();

        }

        private void btnGetPeriodAttLog_Click(object sender, EventArgs e)
        {
            // The checkbox state is copied into the shared connection record before querying, so
            // that record holds this tab's choice for the query that follows.
            Dal.CommonClass.gConnRec.IsEnableGetLogCounts = chEnableCalsCount.Checked;
            FetchDataStart();

            string StartTime = "";
            string EndTime = "";
            string PIN = "";
            string DeviceID = "";
            // Both time boxes must be non-blank; otherwise the localized message replaces the
            // progress text set just above and nothing is queried. The time strings are passed on
            // trimmed but not parsed.
            if (txtStarttimeAtt.Text.Trim() != "" && txtEndtimeAtt.Text.Trim() != "")
            {
                StartTime = txtStarttimeAtt.Text.Trim();
                EndTime = txtEndtimeAtt.Text.Trim();
                PIN = txtUserID.Text.Trim();
                try
                {

                    // A failing device lookup is swallowed and DeviceID keeps its initial value,
                    // so the query still runs.
                    DeviceID = Dal.CommonClass.GetDevSNCombo(cboAttSN.Text.Trim());
                    }
                catch
                { }
                 

            }
            else
            {
                labMsgAtt.Visible = true;
                labMsgAtt.Text = labMsgText;
                return;
            }

            {
                try
                {
                    //Lấy dữ liệu chưa máy chấm công
                    List<AttLogModel> list = Dal.AttLogDal.GetAttlogByTime(Dal.CommonClass.GetlistDatabaseName(cmb_DBID),StartTime, EndTime, PIN, DeviceID, chorderbyDevice.Checked, chorderbyuserid.Checked);


                    int i = 0;
                    // The list is cleared only after the query returns, so a query exception
                    // leaves the previous rows in place.
                    lvAttlogs.Items.Clear();

                    for (i = 0; i < list.Count; i++)
                    {
                        FetchDataUpdate();
                        // Passing true bypasses the paused-online-view check, so every fetched row
                        // is added.
                        AddNewAttlogInListview(list[i],true);
                        System.Windows.Forms.Application.DoEvents();
                    }
                    FetchDataEnd();
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Load attlog info error:" + ex.ToString());
                }

            }
        }

        private void btnGetAllAttlog_Click(object sender, EventArgs e)
        {

            Dal.CommonClass.gConnRec.IsEnableGetLogCounts = chEnableCalsCount.Checked;
            FetchDataStart();
            try
            {
                // Same flow as the period query but with no time, user or device filter; here the
                // counter is bumped after each row is added rather than before.
                List<AttLogModel> list = Dal.AttLogDal.Get(Dal.CommonClass.GetlistDatabaseName(cmb_DBID));
                int i = 0;
                lvAttlogs.Items.Clear();
                for (i = 0; i < list.Count; i++)
                {
                    AddNewAttlogInListview(list[i],true);
                    System.Windows.Forms.Application.DoEvents();
                    FetchDataUpdate();

                }
                FetchDataEnd();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load Oplog info error:" + ex.ToString());
            }


        }

        /// <summary>
        /// Only empties the list view; since row numbers come from the item count, the next
        /// appended row, fetched or live, is numbered 1.
        /// </summary>
        private void btnClearListLog_Click(object sender, EventArgs e)
        {

            lvAttlogs.Items.Clear();
        }

        private void lvAttlogs_SelectedIndexChanged(object sender, EventArgs e)
        {

        }
        #endregion
    }
}
