/*
 * Shows server send and receive traffic in a read-only rich text box and mirrors it through
 * CommonClass.ConsoleWrite. AddCommInfo picks a direction heading from Mode, filters the message
 * through parsestringvalues and appends both to the box. While paused, only the console copy is
 * written. The pause state and its captions are static, so every instance shares them. The pause
 * button flips that state and copies it to CommonClass.gConnRec.IsPausedOnlineview.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Dal;

namespace SelsaVio.NewControl
{
    public partial class CommInfoMng : UserControl
    {
        static bool bPauseFlag = false;
        /// <summary>
        /// LoadLng replaces both captions, and btPause_Click chooses between them.
        /// </summary>
        static String sPauseLng = "Pause";
        static String sResumeLng = "Resume";
        public CommInfoMng()
        {
            InitializeComponent();
        }
        public void LoadLng(string langPath)
        {
            try
            {
                Ini lng = new Ini(System.IO.Directory.GetCurrentDirectory() + "/" + langPath);
                btClear.Text = lng.Read("CommInfo", "btClear");
                btPause.Text = lng.Read("CommInfo", "btPause");
                sPauseLng = lng.Read("CommInfo", "Pause");
                sResumeLng = lng.Read("CommInfo", "Resume");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        public void ShowVersion(String verString)
        {
            labVersion.Text = verString;
        }

        public void ClearCommInfo()
        {
            rtbCommInfo.Clear();
        }

        public String parsestringvalues(string info)
        {
            try
            {
                string[] vArray = info.Split(new Char[] { '\r', '\n' });
                string strData = "";
                int iCount = vArray.Count();
                // Every segment is examined, including the last. "a\r\nb" splits into ["a","","b"],
                // and "a" and "b" are kept.
                for (int i = 0; i < iCount; i++)
                {
                    // Matching is a case-sensitive substring test anywhere in the line, so
                    // "Accept-Encoding" is dropped too while "accept" is kept.
                    if (vArray[i].Contains("User-Agent") == true ||
                        vArray[i].Contains("Connection") == true ||
                        vArray[i].Contains("Accept") == true ||
                        vArray[i].Contains("Content-Type") == true
                        )
                        continue;

                    // A Content-Length line becomes a bare line break before the body. "POST
                    // /x\r\nContent-Length: 3\r\n\r\nabc" gives "\r\nPOST /x\r\n\r\nabc\r\n". The
                    // leading break puts the text on a new line after the heading.
                    if (vArray[i].Contains("Content-Length") == true)
                    {
                        strData = strData + "\r\n";
                        continue;
                    }
                    if (vArray[i].Trim() == "")
                    {
                        continue;
                    }
                    strData = strData + "\r\n" + vArray[i].ToString();
                }
                return strData + "\r\n";
            }
            catch
            {
                // On any exception, the whole message is returned trimmed and unfiltered.
                return info.Trim() + "\r\n";
            }
        }
        /// <summary>
        /// Mode 0 selects the receive heading, and any other value selects the send heading.
        /// </summary>
        public void AddCommInfo(string info, int Mode)
        {
            // While paused, the box is left untouched and the console gets only the trimmed raw
            // text, with no heading.
            if (bPauseFlag == true)
            {
                CommonClass.ConsoleWrite(info.Trim() + "\r\n");
            }
            else
            {
                if (Mode == 0)
                {
                    rtbCommInfo.AppendText("Sever Receive Data:");


                    CommonClass.ConsoleWrite("Sever Receive Data:");

                }
                else
                {
                    rtbCommInfo.AppendText("Sever Send Data:");
                    CommonClass.ConsoleWrite("Sever Send Data:");
                }
                rtbCommInfo.AppendText(parsestringvalues(info));


                // The console copy is the unfiltered text, while the box holds the filtered
                // version.
                CommonClass.ConsoleWrite(info.Trim() + "\r\n");
            }
        }

        private void btClear_Click(object sender, EventArgs e)
        {
            ClearCommInfo();
        }

        private void btPause_Click(object sender, EventArgs e)
        {
            bPauseFlag = !bPauseFlag;
            // The caption names the action the next click will perform.
            btPause.Text = (bPauseFlag == true) ? sResumeLng : sPauseLng;

            CommonClass.gConnRec.IsPausedOnlineview = bPauseFlag;
        }
    }
}
