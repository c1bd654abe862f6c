/*
 * Shows device command log records from a chosen database in a list and lets the user inspect one
 * record. The constructor fills the database combo, and the Load handler sets today's time range
 * and fills the device SN combo. Both load buttons fetch a full list, clear the view, then append
 * each record through AddNewOpLogDevCmdToListview with userRequested true, while FetchDataStart,
 * FetchDataUpdate and FetchDataEnd keep a running count in labMsg. Selecting a row copies its
 * Content and ReturnValue cells into the two text boxes.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Dal;
using Model;
using Newtonsoft.Json;
using System.Collections.Generic;

namespace SelsaVio.NewControl
{
    public partial class OpLogDevCMDTab : UserControl
    {
        public OpLogDevCMDTab()
        {
            // This must run first, because it creates cmb_DBID before the next line fills it.
            InitializeComponent();
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true);
        }

        #region Show Data Loading
        /// <summary>
        /// Counts rows appended during the current load, and FetchDataStart resets it; after three
        /// rows labMsg reads "Please Wait getting data3".
        /// </summary>
        private double stcount = 0;
        private string dbName = "";
        private void FetchDataStart()
        {
            stcount = 0;
            this.labMsg.Visible = true;
            this.labMsg.Text = "Please Wait getting data";
        }
        private void FetchDataUpdate()
        {
            this.labMsg.Visible = true;
            stcount++;
            this.labMsg.Text = "Please Wait getting data" + stcount.ToString();
        }
        private void FetchDataEnd()
        {
            this.labMsg.Visible = true;
            this.labMsg.Text = "Getting data Done" + stcount.ToString();
        }
        #endregion

        #region 语言包读取处理
        /// <summary>
        /// This is shown when a time box is blank in the period search, and it stays empty until
        /// LoadLng has run.
        /// </summary>
        private string labMsgText = "";
        public void LoadLng(string langPath)
        {
            try
            {
                // The language file path is taken relative to the current working directory; all
                // keys are read from the "OpLog Manage" section.
                Ini lg = new Ini(Directory.GetCurrentDirectory() + "/" + langPath);
                // Op Log
                labOpSN.Text = lg.Read("OpLog Manage", "labOpSN");
                labStarttimeOplog.Text = lg.Read("OpLog Manage", "labStarttimeOplog");
                labEndtimeOplog.Text = lg.Read("OpLog Manage", "labEndtimeOplog");
                labMsgText = lg.Read("OpLog Manage", "labMsgOplog1");
                btnClearOpLog.Text = lg.Read("OpLog Manage", "btnClearOpLog");
                btnGetAllOplog.Text = lg.Read("OpLog Manage", "btnGetAllOplog");
                btnGetPeriodLog.Text = lg.Read("OpLog Manage", "btnGetPeriodLog");
            }
            catch (Exception e)
            {
                // If any read throws, the labels after that point keep their previous text.
                MessageBox.Show(e.Message);
            }
        }
        #endregion

        #region GetAllDevSNToCmbo

        private void GetAllDevSNToCmbo(object sender, System.EventArgs e)
        {
            // Fills the SN combo for the database currently selected in cmb_DBID, so the choices
            // follow that selection each time the list drops down.
            CommonClass.FillAllDevSNToCmbo(CommonClass.GetlistDatabaseName(cmb_DBID), ref this.cboOpSN);
        }

        /// <summary>
        /// Flag 1 gives today at 00:00:00 and flag 2 gives today at 23:59:59. Any other flag gives
        /// a fixed string. Month and day are not zero-padded, so month 3 and day 5 give "-3-5".
        /// </summary>
        private string GetNowDateStr(int flag)
        {
            string nowDate = "";
            int startDateType = 1;
            int endDateType = 2;
            int year = DateTime.Now.Year;
            int month = DateTime.Now.Month;
            int day = DateTime.Now.Day;
            if (flag == startDateType)
            {
                nowDate = year.ToString() + "-" + month.ToString() + "-" + day.ToString() + " 00:00:00";
            }
            else if (flag == endDateType)
            {
                nowDate = year.ToString() + "-" + month.ToString() + "-" + day.ToString() + " 23:59:59";
            }
            else
            {
                nowDate = "2015-02-03 00:00:00";
            }
            return nowDate;
        }
        
        private void LoadDefaultData(object sender, System.EventArgs e)
        {
            int startDateType = 1;
            int endDateType = 2;
            // These lines overwrite the time text set in the designer.
            this.txtStarttimeOplog.Text = GetNowDateStr(startDateType);
            this.txtEndtimeOplog.Text = GetNowDateStr(endDateType);

            GetAllDevSNToCmbo(sender, e);
        }
        #endregion

        #region OplogManage Page Load
        private void OplogManageTab_Load(object sender, EventArgs e)
        {
            LoadDefaultData(sender, e);

            // Setting this static turns off the cross-thread access check for every control in the
            // process, not only this one.
            Control.CheckForIllegalCrossThreadCalls = false;
        }
        #endregion

        #region DispDevLogInfo And OplogMange Style
        public void AddNewOpLogDevCmdToListview(DeviceCmdModel oplog, bool userRequested = false)
        {
            // While the online view is paused, rows pushed here are dropped. The load buttons pass
            // userRequested=true so their results always appear.
            if (CommonClass.gConnRec.IsPausedOnlineview && !userRequested)
                return;
            // The Index column is the one-based row position, so the first row gets "1". Subitems
            // follow the column order, which puts Content at index 3 and ReturnValue at index 7,
            // as lvOplog_SelectedIndexChanged expects.
            this.lvOplog.Items.Add((this.lvOplog.Items.Count + 1).ToString());
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.ID.ToString());
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.DevSN);
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.Content);
            // Times are shown day-first.
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.CommitTime.ToString("dd/MM/yyyy HH:mm:ss"));
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.TransTime.ToString("dd/MM/yyyy HH:mm:ss"));
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.ResponseTime.ToString("dd/MM/yyyy HH:mm:ss"));
            this.lvOplog.Items[this.lvOplog.Items.Count - 1].SubItems.Add(oplog.ReturnValue);

        }
        #endregion

        #region OplogManage Style
        private void btnGetAllOplog_Click(object sender, EventArgs e)
        {
            FetchDataStart();
            try
            {
                // The fetch runs before the list is cleared, so if it throws, the old rows stay
                // and only the error box appears.
                List<DeviceCmdModel> oplogs = DeviceCmdDal.Get(CommonClass.GetlistDatabaseName(cmb_DBID));
                int i = 0; 
                lvOplog.Items.Clear(); 
                for (i = 0; i < oplogs.Count; i++)
                {
                    FetchDataUpdate();
                    AddNewOpLogDevCmdToListview(oplogs[i],true);
                    // Lets the label and the list repaint while a long load is still running.
                    Application.DoEvents();
                    Application.DoEvents();
                }
                FetchDataEnd();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load Oplog info error:" + ex.ToString());
            }
        }
        private void btnGetPeriodLog_Click(object sender, EventArgs e)
        {
            FetchDataStart();
            string startTime = "";
            string endTime = "";
            string SN = "";
            // Both time boxes must be non-blank. Otherwise the list is left untouched. The times
            // go to the query as typed, without being parsed here.
            if (this.txtStarttimeOplog.Text.Trim() != "" && this.txtEndtimeOplog.Text.Trim() != "")
            {
                startTime = txtStarttimeOplog.Text.Trim();
                endTime = txtEndtimeOplog.Text.Trim();
                // The SN comes from the combo text; it may be blank if no device was picked.
                SN = CommonClass.GetDevSNCombo(cboOpSN.Text.Trim());
            }
            else
            {
                labMsg.Visible = true;
                labMsg.Text =labMsgText;
                return;
            }
            try
            {
                // As with Get All, the list is cleared only after the query has returned.
                List<DeviceCmdModel> oplogs = DeviceCmdDal.GetOplogByTime(CommonClass.GetlistDatabaseName(cmb_DBID), startTime, endTime, SN);
                int i = 0;
                lvOplog.Items.Clear();
                for (i = 0; i < oplogs.Count; i++)
                {
                    FetchDataUpdate();
                    AddNewOpLogDevCmdToListview(oplogs[i],true);
                    Application.DoEvents();
                }
                FetchDataEnd();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load Oplog info error:" + ex.ToString());
            }
        }

        private void btnClearOpLog_Click(object sender, EventArgs e)
        {
            lvOplog.Items.Clear();
        }
        private void lvOplog_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            //若未有选择任何项，则退出
            if (lvOplog.FocusedItem == null) return; //如果没有选择任何项，则退出方法
            ListViewItem OneRow = lvOplog.FocusedItem;
            // Index 3 is the Content cell and index 7 is the ReturnValue cell, matching the order
            // used in AddNewOpLogDevCmdToListview.
            txtDevCmd.Text = OneRow.SubItems[3].Text;
            txtReturnValue.Text = OneRow.SubItems[7].Text;
        }
        #endregion

        private void label7_Click(object sender, System.EventArgs e)
        {
            // Clicking the asterisk label refills the database combo with the same call as the
            // constructor.
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true);
        }
    }
}
