#region

using System;
using System.Drawing;
using System.Windows.Forms;

#endregion

namespace SelsaVio
{
    /// <summary>
    /// Customized tab control to draw an image behind the title when a tab is selected.
    /// </summary>
    public class PushTabControl : TabControl
    {
        /// <summary>
        /// Image to use as the back image on all the tabs.
        /// </summary>
        Image backImage = null;

        /// <summary>
        /// Constructor
        /// </summary>
        public PushTabControl()
        {
            // UserPaint hands all tab drawing to OnPaint. The double-buffering flags avoid
            // flicker, and ResizeRedraw repaints the whole control on resize.
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor
            | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            UpdateStyles();

            // Every tab is a fixed 65 wide by 75 tall, leaving room for the icon above the title.
            SizeMode = TabSizeMode.Fixed;
            ItemSize = new Size(65, 75);

            //create a new bitmap class
            backImage = new Bitmap(GetType(), "bg_tabcontrol.png");
        }

        protected override void OnPaint(PaintEventArgs e)
        {


            for (int count = 0; count < TabPages.Count; count++)
            {
                //Get Tab rectangle
                Rectangle tabRect = GetTabRect(count);
                PointF pPoint = new PointF();
                SizeF textSize = TextRenderer.MeasureText(TabPages[count].Text, Font);

                //Check if the tab is selected
                if (SelectedIndex == count)
                {
                    //Check if there is an image
                    if (backImage != null)
                    {
                        //Draw the background image
                        e.Graphics.DrawImage(backImage, GetTabRect(count));
                    }
                }
                // Centre the title horizontally. For example, a tab at X=0, 65 wide, with 45-wide
                // text gives X = 10.
                pPoint.X = tabRect.X + (tabRect.Width - textSize.Width) / 2;
                // The title sits at the tab bottom, raised by the control's Padding.Y.
                pPoint.Y = tabRect.Bottom - textSize.Height - Padding.Y;
                //Draw the title with a diffrent color
                e.Graphics.DrawString(TabPages[count].Text, Font,
                                    SystemBrushes.ControlLightLight,
                                    pPoint.X, pPoint.Y);

                // The light copy is drawn first and the dark text one pixel higher, so a light
                // edge shows under the title.
                pPoint.Y -= 1;
                e.Graphics.DrawString(TabPages[count].Text, Font,
                                     SystemBrushes.ControlText,
                                     pPoint.X, pPoint.Y);

                if (ImageList != null)
                {
                    Int32 imgIndex = TabPages[count].ImageIndex;
                    string imgKey = TabPages[count].ImageKey;
                    // A 1x1 placeholder is drawn when the tab has neither an index nor a key. If
                    // both are set, ImageKey wins because it is read last.
                    Image pTabImg = new Bitmap(1, 1);

                    if (imgIndex > -1)
                    {
                        pTabImg.Dispose();
                        pTabImg = ImageList.Images[imgIndex];
                    }

                    if (!String.IsNullOrEmpty(imgKey))
                    {
                        pTabImg.Dispose();
                        pTabImg = ImageList.Images[imgKey];
                    }

                    // The icon is centred horizontally, 10 pixels below the top padding.
                    e.Graphics.DrawImage(pTabImg, tabRect.X + (tabRect.Width - pTabImg.Width) / 2, tabRect.Top + Padding.Y + 10);
                    pTabImg.Dispose();
                }


            }
        }

       
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion
    }
}
