using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using Xunit;

namespace SelsaVio.Tests
{
    public class CommPanelTests
    {
        public CommPanelTests()
        {
            MainFormTests.SeedCatalogue();
        }

        // The listener answers on MainForm's thread: the window's messages are pumped until the device has its answer.
        static void Pump(Task task)
        {
            while (!task.Wait(10))
                Application.DoEvents();
        }

        [Fact]
        public void TheListenersErrorsShowTheirTextInTheCommPanel()
        {
            using (MessageBoxes boxes = new MessageBoxes())
            using (MainForm f = new MainForm())
            {
                f.Show();
                TcpListener free = new TcpListener(IPAddress.Loopback, 0);
                free.Start();
                int port = ((IPEndPoint)free.LocalEndpoint).Port;
                free.Stop();
                ((ComboBox)f.Controls.Find("cbbServerIP", true)[0]).Text = "127.0.0.1";
                ((TextBox)f.Controls.Find("txtServerPort", true)[0]).Text = port.ToString();
                ((Button)f.Controls.Find("btnRunServer", true)[0]).PerformClick();
                RichTextBox text = (RichTextBox)f.Controls.Find("rtbCommInfo", true)[0];
                text.Clear();

                Pump(Task.Run(() => new WebClient().UploadString("http://127.0.0.1:" + port + "/iclock/cdata?SN=DEV1&table=ATTLOG", "1001\tyesterday\n")));
                Pump(Task.Run(() =>
                {
                    using (TcpClient device = new TcpClient("127.0.0.1", port))
                    {
                        device.GetStream().Write(Encoding.ASCII.GetBytes("GET\r\n\r\n"), 0, 7);
                        device.GetStream().ReadByte();
                    }
                }));
                f.Close();

                Assert.Contains("ATTLOG DEV1 bad line \"1001\tyesterday\":", text.Text);
                Assert.Contains("GET: Index was outside the bounds of the array.", text.Text);
            }
        }
    }
}
