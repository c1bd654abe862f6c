/*
 * Draws a tab strip of fixed 65 by 75 tabs entirely by hand, painting an embedded background image
 * behind the selected tab. Each tab shows its caption centred near the bottom edge with a light
 * one-pixel emboss and, when an ImageList is set, its icon centred near the top.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SelsaVio
{
    public class PushTabControl : TabControl
    {
        private System.ComponentModel.IContainer components = null;
        private Image backImage;
        public PushTabControl()
        {
            // UserPaint with AllPaintingInWmPaint hands all drawing to OnPaint, ResizeRedraw
            // repaints on resize, and double buffering avoids flicker.
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            UpdateStyles();
            SizeMode = TabSizeMode.Fixed;
            ItemSize = new Size(65, 75);
            // Loads the image from a manifest resource scoped to this type's namespace; if that
            // resource is not embedded, the Bitmap constructor throws and the control cannot be
            // created.
            backImage = new Bitmap(GetType(), "bg_tabcontrol.png");
        }
        protected override void OnPaint(PaintEventArgs e)
        {
           
            for (int i = 0; i < TabCount; i++)
            {
                Rectangle tabrect = GetTabRect(i);
                PointF point = new PointF();
                SizeF sizef = TextRenderer.MeasureText(TabPages[i].Text, Font);
                if (SelectedIndex == i)
                {
                    if (backImage != null)
                    {
                        e.Graphics.DrawImage(backImage, GetTabRect(i));
                    }
                }
                //获取文本的位置
                point.X = tabrect.X + (tabrect.Width - sizef.Width) / 2;
                // Text is centred horizontally and lifted Padding.Y above the tab's bottom; it is
                // drawn first in the light colour, then one pixel higher in the normal text
                // colour, leaving a light edge below the glyphs.
                point.Y = tabrect.Bottom - sizef.Height - Padding.Y;
                e.Graphics.DrawString(TabPages[i].Text, Font, SystemBrushes.ControlLightLight, point.X, point.Y);
                point.Y = point.Y - 1;
                e.Graphics.DrawString(TabPages[i].Text, Font, SystemBrushes.ControlText, point.X, point.Y);
                if (ImageList != null)
                {
                    int imageIndex = TabPages[i].ImageIndex;
                    string imageKey = TabPages[i].ImageKey;
                    // A 1x1 placeholder is drawn when the tab has neither an image index nor a
                    // key; the key is checked last, so it wins over an index.
                    Image image = new Bitmap(1, 1);
                    if (imageIndex > -1)
                    {
                        image.Dispose();
                        image = ImageList.Images[imageIndex];
                    }
                    if (!string.IsNullOrEmpty(imageKey))
                    {
                        image.Dispose();
                        image = ImageList.Images[imageKey];
                    }
                    e.Graphics.DrawImage(image, tabrect.X + (tabrect.Width - image.Width) / 2, tabrect.Top + Padding.Y + 10);
                    image.Dispose();
                }
            }
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }
    }
}
