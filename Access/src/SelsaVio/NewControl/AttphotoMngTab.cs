/*
 * Shows the JPEG captures in the working directory's Capture folder whose names start with the
 * selected database's name: a list gives each file's index, name, type and size, and a picture box
 * previews one of them. ScanPhotoFile fills the list and previews the first match, and the list's
 * selection and ShowAttPhoto change the preview later. Each handler that swaps the preview keeps
 * the old Image and disposes it only after the box has let go of it.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Dal;

namespace SelsaVio.NewControl
{
    public partial class AttphotoMngTab : UserControl
    {
        private String dbName = "";
        private double stcount = 0;

        public AttphotoMngTab()
        {
            InitializeComponent();

            // The database combo is filled once here; clicking the red asterisk label fills it
            // again the same way.
            Dal.CommonClass.listDataFillDatabase("", ref cmb_DBID, true);
        }
        public void LoadLng(string langPath)
        {
            try
            {
                // The language file path is relative to the current working directory. Any failure
                // while reading is shown in a message box and leaves the remaining headers
                // unchanged.
                Ini ini = new Ini(System.IO.Directory.GetCurrentDirectory() + "/" + langPath);

                // Column indexes 0 to 3 follow the order in which the designer adds the headers:
                // index, name, type, size.
                this.lvAttPhoto.Columns[0].Text = ini.Read("AttPhoto Manage", "colIndex");
                this.lvAttPhoto.Columns[1].Text = ini.Read("AttPhoto Manage", "colAttPhotoName");
                this.lvAttPhoto.Columns[2].Text = ini.Read("AttPhoto Manage", "colPhotoType");
                this.lvAttPhoto.Columns[3].Text = ini.Read("AttPhoto Manage", "colSize");

 
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }
        public void ShowAttPhoto(string Path)
        {
            // The scan previews the first match, and the image at Path then replaces it.
            // Image.FromFile is not guarded here, so a bad path throws to the caller.
            ScanPhotoFile();

            Image old = this.picAttpho.Image;
            this.picAttpho.Image = Image.FromFile(Path);
            if (old != null) old.Dispose();
            this.picAttpho.SizeMode = PictureBoxSizeMode.StretchImage;

            this.picAttpho.Update();

        }
        private void ScanPhotoFile()
        {
            DirectoryInfo captureFolder = new DirectoryInfo(System.IO.Directory.GetCurrentDirectory() + "\\Capture");
            // The selected database name is the file name prefix, so a prefix "A" matches both
            // "A1.jpg" and "AB.jpg".
            FileInfo[] photoFiles = captureFolder.GetFiles(Dal.CommonClass.GetlistDatabaseName(this.cmb_DBID) + "*.jpg");

            // With no match, the list and the preview keep what they showed before.
            if (photoFiles.Length == 0)
            {
                this.labPhotoName.Text = "No capture.";
                return;
            }

            if (photoFiles.Length >= 1)
            {
                this.labPhotoName.Text = photoFiles[0].Name;
                Image old = this.picAttpho.Image;
                this.picAttpho.Image = null;
                if (old != null) old.Dispose();
                try
                {
                    // Image.FromFile hands the path to native code, so it is built with the
                    // platform's separator.
                    string file = System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory(), "Capture", photoFiles[0].Name);
                    this.picAttpho.Image = Image.FromFile(file);
                    this.picAttpho.SizeMode = PictureBoxSizeMode.StretchImage;
                }
                catch
                {
                }

                this.picAttpho.Update();

                // Clearing first makes the index computed below restart at 1.
                this.lvAttPhoto.Items.Clear();

                string photoType = "";

                foreach (FileInfo photoFile in photoFiles)  //遍历文件 
                {
                        this.lvAttPhoto.Items.Add((this.lvAttPhoto.Items.Count + 1).ToString());
                        this.lvAttPhoto.Items[this.lvAttPhoto.Items.Count - 1].SubItems.Add(photoFile.Name);
                        // Only the name's length decides the type: a 19-character name gets
                        // "pass", an 18-character one gets "bad".
                        if (photoFile.Name.Length > 18)
                            photoType = "pass";
                        else
                            photoType = "bad";
                        this.lvAttPhoto.Items[this.lvAttPhoto.Items.Count - 1].SubItems.Add(photoType);
   
                        this.lvAttPhoto.Items[this.lvAttPhoto.Items.Count - 1].SubItems.Add(photoFile.Length.ToString());

                        // Lets the UI paint and handle input between rows, so other handlers may
                        // run while the list is still filling.
                        Application.DoEvents();
                }
            }
        }
        private void AttphotoMngTab_Load(object sender, EventArgs e)
        {
        }

        private void lvAttPhoto_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Zero or several selected rows leave the preview as it is.
            if (1 == this.lvAttPhoto.SelectedItems.Count)
            {
                Image old = this.picAttpho.Image;
                this.picAttpho.Image = null;
                if (old != null) old.Dispose();
                try
                {
                    // Sub-item 1 is the file name added by the scan, and it is resolved against
                    // Capture in the current directory.
                    this.labPhotoName.Text = this.lvAttPhoto.SelectedItems[0].SubItems[1].Text;
                    string file = System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory(), "Capture", this.lvAttPhoto.SelectedItems[0].SubItems[1].Text);
                    this.picAttpho.Image = Image.FromFile(file);
                    this.picAttpho.SizeMode = PictureBoxSizeMode.StretchImage;
                }
                catch
                {
                }

                this.picAttpho.Update();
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
            Dal.CommonClass.listDataFillDatabase("", ref cmb_DBID, true);
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            // After the rescan has previewed the first capture, the next lines clear the picture
            // box and dispose that image.
            this.lvAttPhoto.Items.Clear();
            ScanPhotoFile();
            Image old = this.picAttpho.Image;
            this.picAttpho.Image = null;
            if (old != null) old.Dispose();
            this.picAttpho.Update();

        }
    }
}
