/*
 * Lists the JPEG captures in the Capture folder under the current working directory and previews
 * one of them. Only files whose names start with the string CommonClass.GetlistDatabaseName
 * returns for the database combo box are listed. ScanPhotoFile does the scan: it previews the
 * first match, then rebuilds the list with an index, the name, a pass/bad tag and the byte size.
 * Selecting exactly one row loads that file into the preview, and Refresh rescans and then blanks
 * the preview. The combo box is refilled on construction, on Load and when the red asterisk label
 * is clicked.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
namespace SelsaVio.NewControl
{
    public partial class AttphotoMngTab : UserControl
    {
        #region VarScope
        string dbName = "";
        #endregion

        public AttphotoMngTab()
        {
            InitializeComponent();
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }


        /// <summary>
        /// Columns 0 to 3 are renamed in order from the "AttPhoto Manage" section of the INI file
        /// at the current directory plus langPath. An exception is shown in a message box rather
        /// than thrown, so columns set before the failure keep their new text.
        /// </summary>
        public void LoadLng(string langPath)
        {
            try
            {
                Ini lng = new Ini(System.IO.Directory.GetCurrentDirectory() + "/" + langPath);
                lvAttPhoto.Columns[0].Text = lng.Read("AttPhoto Manage", "colIndex");
                lvAttPhoto.Columns[1].Text = lng.Read("AttPhoto Manage", "colAttPhotoName");
                lvAttPhoto.Columns[2].Text = lng.Read("AttPhoto Manage", "colPhotoType");
                lvAttPhoto.Columns[3].Text = lng.Read("AttPhoto Manage", "colSize");

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }


        public void ShowAttPhoto(String Path)
        {
            // The rescan rebuilds the list and previews the first match, and Path then replaces
            // that preview. With no catch here, a bad Path throws to the caller.
            ScanPhotoFile();

            picAttpho.Image = Image.FromFile(Path);
            picAttpho.SizeMode = PictureBoxSizeMode.StretchImage;
            picAttpho.Update();
        }
        private double stcount = 0;

        private void ScanPhotoFile()
        {

            DirectoryInfo folder = new DirectoryInfo(Directory.GetCurrentDirectory() + "\\Capture");
            FileInfo[] files = folder.GetFiles(CommonClass.GetlistDatabaseName(cmb_DBID) + "*.jpg");
            // With no matches the method returns before the list is cleared, so earlier rows and
            // the earlier preview stay on screen.
            if (files.Length == 0)
            {
                labPhotoName.Text = "No capture.";
                return;
            }

            labPhotoName.Text = (files[0].Name);
            // The preview is cleared first so that a failed load, which is swallowed, leaves it
            // empty rather than stale.
            picAttpho.Image = null;
            try
            {
                string sImagename = Directory.GetCurrentDirectory() + "\\Capture\\" + files[0].Name;
                picAttpho.Image = Image.FromFile(sImagename);
                picAttpho.SizeMode = PictureBoxSizeMode.StretchImage;
            }
            catch
            {

            }
            picAttpho.Update();


            lvAttPhoto.Items.Clear();

            string strsize = "";
            foreach (FileInfo file in files)
            {
                
                // Row numbers count from 1, and each sub-item is appended to the row just added,
                // the last one in the list.
                lvAttPhoto.Items.Add((lvAttPhoto.Items.Count + 1).ToString());
                lvAttPhoto.Items[lvAttPhoto.Items.Count - 1].SubItems.Add(file.Name);

                // The tag depends only on the name's length. "ab123.jpg" (9 characters) gives
                // "bad" and a 19-character name gives "pass".
                if (file.Name.Length > 18)
                {
                    strsize = "pass";
                }
                else
                {
                    strsize = "bad";
                }

                lvAttPhoto.Items[lvAttPhoto.Items.Count - 1].SubItems.Add(strsize);

                lvAttPhoto.Items[lvAttPhoto.Items.Count - 1].SubItems.Add(file.Length.ToString());
                // Lets the UI repaint between rows while a long folder is listed.
                Application.DoEvents();
            }
        }

        private void AttphotoMngTab_Load(object sender, EventArgs e)
        {
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }

        private void lvAttPhoto_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Runs only when exactly one row is selected. The file is found by the name in
            // sub-item 1, the name column, under Capture.
            if (1 == lvAttPhoto.SelectedItems.Count)
            {
                picAttpho.Image = null;
                try
                {
                    labPhotoName.Text = lvAttPhoto.SelectedItems[0].SubItems[1].Text;
                    string sImagename = Directory.GetCurrentDirectory() + "\\Capture\\" + lvAttPhoto.SelectedItems[0].SubItems[1].Text;
                    picAttpho.Image = Image.FromFile(sImagename);
                    picAttpho.SizeMode = PictureBoxSizeMode.StretchImage;
                }
                catch
                {

                }
                picAttpho.Update();
            }
        }

        private void picAttpho_Click(object sender, EventArgs e)
        {

        }

        private void panel2_Paint(object sender, PaintEventArgs e)
        {

        }

        private void cmb_DBID_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void label7_Click(object sender, EventArgs e)
        {
            // Clicking the asterisk refills the database list.
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true, "");
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            lvAttPhoto.Items.Clear();
            // The preview is blanked after the scan, so the first file's picture goes away while
            // the name label still shows that file's name.
            ScanPhotoFile();

            picAttpho.Image = null;
            picAttpho.Update();
        }
    }
}
