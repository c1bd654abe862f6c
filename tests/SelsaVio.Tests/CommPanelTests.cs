/*
 * Checks that the listener's errors reach the main window's comm panel. With the server started on
 * a free port, a bad ATTLOG line and a malformed raw request each leave their error text in
 * rtbCommInfo. The constructor resets the working folder and the program state in the same way as
 * the main window tests.
 */
using System.Net.Sockets;
using System.Text;
using System.Windows.Forms;
using Xunit;

namespace SelsaVio.Tests
{
    public class CommPanelTests
    {
        public CommPanelTests()
        {
            MainFormTests.StartBehindTheCheck();
        }

        [Fact]
        public void TheListenersErrorsShowTheirTextInTheCommPanel()
        {
            using (MessageBoxes boxes = new MessageBoxes())
            using (MainForm f = new MainForm())
            {
                f.Show();
                string url = MainFormTests.StartServer(f);
                RichTextBox text = MainFormTests.Find<RichTextBox>(f, "rtbCommInfo");
                text.Clear();

                MainFormTests.Device(c => c.UploadData(url + "cdata?SN=DEV1&table=ATTLOG", Encoding.UTF8.GetBytes("1001\tyesterday\n")));
                MainFormTests.Device(c =>
                {
                    using (TcpClient device = new TcpClient("127.0.0.1", new System.Uri(url).Port))
                    {
                        // The request line has no path or version, so the listener's parsing fails
                        // with the index error asserted below. Reading one byte waits until the
                        // listener replies or closes the connection.
                        device.GetStream().Write(Encoding.ASCII.GetBytes("GET\r\n\r\n"), 0, 7);
                        device.GetStream().ReadByte();
                    }
                    return new byte[0];
                });
                f.Close();

                // The text box is read after the form is closed, so both errors must already have
                // been written.
                Assert.Contains("ATTLOG DEV1 bad line \"1001\tyesterday\":", text.Text);
                Assert.Contains("GET: Index was outside the bounds of the array.", text.Text);
            }
        }
    }
}
