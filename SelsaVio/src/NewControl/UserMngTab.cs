/*
 * Shows the users of the picked database in a list view, each with a count of FP9, FP10, face and
 * bio-data templates. lstUserInfoAdd adds a row with all four counts at "0". AddToUserCount then
 * finds a row by its PIN and raises one count column by one. The Update methods and the load
 * button both go through it, so a user's row must exist before that user's templates are counted.
 * The column constants must match the column order that LoadLng labels.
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
    /// Lists the users of the chosen database with how many FP9, FP10, face and bio-data
    /// templates each has. Users and templates pushed by a device are added as they arrive.
    /// </summary>
    public partial class UserMngTab : UserControl
    {
        // Columns of the template counts, in list order.
        const int colFP9Count = 6, colFP10Count = 7, colFaceCount = 8, colBioDataCount = 9;

        public UserMngTab()
        {
            InitializeComponent();
            // Fills cmb_DBID, which btnGetAllUser_Click reads through GetlistDatabaseName to
            // choose the database.
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }

        public void LoadLng(string langPath)
        {
            try
            {
                // The path is built from the current working directory, so the language file is
                // found only when the process runs from the folder that holds it. On any failure,
                // the headers already set keep their new text and the rest keep their old text.
                Ini ini = new Ini(Directory.GetCurrentDirectory() + "/" + langPath);
                lvUserInfo.Columns[0].Text = ini.Read("User Manage", "colIndex");
                lvUserInfo.Columns[1].Text = ini.Read("User Manage", "colDevSN");
                lvUserInfo.Columns[2].Text = ini.Read("User Manage", "colPIN");
                lvUserInfo.Columns[3].Text = ini.Read("User Manage", "colUserName");
                lvUserInfo.Columns[4].Text = ini.Read("User Manage", "colPri");
                lvUserInfo.Columns[5].Text = ini.Read("User Manage", "colCard");
                lvUserInfo.Columns[6].Text = ini.Read("User Manage", "colFP9");
                lvUserInfo.Columns[7].Text = ini.Read("User Manage", "colFP10");
                lvUserInfo.Columns[8].Text = ini.Read("User Manage", "colFace");
                lvUserInfo.Columns[9].Text = ini.Read("User Manage", "colBioData");
                btnGetAllUser.Text = ini.Read("User Manage", "btnGetAllUser");
                btnClearUser.Text = ini.Read("User Manage", "btnClearUser");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        public void lstUserInfoAdd(UserInfoModel user)
        {
            // The index is the row count before the add, plus one, so rows are numbered 1, 2, 3 in
            // order, and numbering starts again at 1 after a Clear.
            ListViewItem item = lvUserInfo.Items.Add((lvUserInfo.Items.Count + 1).ToString());
            item.SubItems.Add(user.DevSN);
            item.SubItems.Add(user.PIN);
            item.SubItems.Add(user.UserName);
            item.SubItems.Add(user.Pri);
            item.SubItems.Add(user.IDCard);
            // The four "0" subitems fill columns 6 to 9, so AddToUserCount always has a number to
            // read and raise.
            item.SubItems.Add("0");
            item.SubItems.Add("0");
            item.SubItems.Add("0");
            item.SubItems.Add("0");
        }

        public void UpdateUserFP9Info(FPVer9Model fp)
        {
            AddToUserCount(fp.PIN, colFP9Count);
        }

        public void UpdateUserFP10Info(FPVer10Model fp)
        {
            AddToUserCount(fp.PIN, colFP10Count);
        }

        public void UpdateUserFaceInfo(FaceModel face)
        {
            AddToUserCount(face.PIN, colFaceCount);
        }

        public void UpdateUserBIODATAInfo(BioData bio)
        {
            AddToUserCount(bio.PIN, colBioDataCount);
        }

        /// <summary>
        /// A template of a user who is not listed is not shown.
        /// </summary>
        private void AddToUserCount(string pin, int col)
        {
            foreach (ListViewItem item in lvUserInfo.Items)
            {
                // The match uses PIN alone, not DevSN, so if two devices list the same PIN only
                // the first row is counted.
                if (item.SubItems[2].Text == pin)
                {
                    // For example, "2" becomes "3".
                    item.SubItems[col].Text = (CommonClass.T11.AsIntegerF(item.SubItems[col].Text) + 1).ToString();
                    return;
                }
            }
        }

        private void btnGetAllUser_Click(object sender, EventArgs e)
        {
            try
            {
                string db = CommonClass.GetlistDatabaseName(cmb_DBID);
                List<UserInfoModel> users = UserInfoDal.Get(db);
                // The list is cleared only after the users have been fetched, so a failing fetch
                // leaves the old rows in place.
                lvUserInfo.Items.Clear();
                foreach (UserInfoModel user in users)
                {
                    lstUserInfoAdd(user);
                    // Lets queued window events, such as clicks, run while the list is only partly
                    // filled.
                    Application.DoEvents();
                }
                // Templates are counted only after every user row exists.
                foreach (FPVer9Model fp in FPVer9Dal.Get(db))
                    AddToUserCount(fp.PIN, colFP9Count);
                foreach (FPVer10Model fp in FPVer10Dal.Get(db))
                    AddToUserCount(fp.PIN, colFP10Count);
                foreach (FaceModel face in FaceDal.Get(db))
                    AddToUserCount(face.PIN, colFaceCount);
                foreach (BioData bio in BioDataDal.Get(db))
                    AddToUserCount(bio.PIN, colBioDataCount);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Load user info error:" + ex.ToString());
            }
        }

        private void btnClearUser_Click(object sender, EventArgs e)
        {
            lvUserInfo.Items.Clear();
        }

        private void label7_Click(object sender, EventArgs e)
        {
            // Clicking the red asterisk reloads the database list.
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }
    }
}
