/*
 * Integration tests for the push listener. Each test starts a ListenClient on a free loopback port
 * in a background thread, sends HTTP requests as a device would, and checks the reply text and the
 * events raised. The constructor subscribes shared handlers that collect errors, raw received text
 * and sent replies into lists for every test, and Dispose stops the listener. Post has text and
 * byte overloads because the photo upload mixes a text header with binary image data.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Dal;
using Model;
using SelsaVio.Commu;
using Xunit;

namespace PushListener.Tests
{
    /// <summary>
    /// Drives SelsaVio's push listener with plain HTTP requests on 127.0.0.1, as a device sends
    /// them. The device's serial is unknown to the Dal (no database here), as for a new device.
    /// </summary>
    public class ListenClientTests : IDisposable
    {
        readonly ListenClient client = new ListenClient();
        readonly Thread thread;
        readonly List<string> errors = new List<string>();
        readonly List<string> received = new List<string>();
        readonly List<string> sent = new List<string>();

        public ListenClientTests()
        {
            client.ServerIP = "127.0.0.1";
            // A fresh port per test instance means no listener from an earlier test can answer
            // these requests.
            client.Port = FreePort();
            client.OnError += errors.Add;
            client.OnReceiveDataEvent += received.Add;
            client.OnSendDataEvent += sent.Add;
            thread = Start(client);
        }

        public void Dispose()
        {
            client.StopListening();
        }

        /// <summary>
        /// Binding to port 0 lets the operating system pick an unused port. The listener is stopped
        /// at once so ListenClient can bind that port.
        /// </summary>
        static int FreePort()
        {
            TcpListener l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        /// <summary>
        /// StartListening runs on a background thread so that it cannot keep the test process
        /// alive. The loop waits up to 500 × 10 ms, about five seconds, for Listening to become
        /// true, and fails the test otherwise.
        /// </summary>
        static Thread Start(ListenClient c)
        {
            Thread t = new Thread(c.StartListening) { IsBackground = true };
            t.Start();
            for (int i = 0; i < 500 && !c.Listening; i++)
                Thread.Sleep(10);
            Assert.True(c.Listening);
            return t;
        }

        string Get(string pathAndQuery)
        {
            // A new WebClient is used for each request. DownloadString throws on a non-success
            // status, which fails the test.
            return new WebClient().DownloadString("http://127.0.0.1:" + client.Port + pathAndQuery);
        }

        string Post(string pathAndQuery, string body)
        {
            return Encoding.UTF8.GetString(Post(pathAndQuery, Encoding.UTF8.GetBytes(body)));
        }

        /// <summary>
        /// UploadData sends the bytes unchanged as a POST body.
        /// </summary>
        byte[] Post(string pathAndQuery, byte[] body)
        {
            return new WebClient().UploadData("http://127.0.0.1:" + client.Port + pathAndQuery, body);
        }

        [Fact]
        public void PushedAttendanceRaisesTheParsedPunch()
        {
            List<AttLogModel> logs = new List<AttLogModel>();
            client.OnNewAttLog += logs.Add;

            // The line holds tab-separated fields: PIN, time, status, verify and three more. The
            // reply counts the accepted lines.
            string answer = Post("/iclock/cdata?SN=DEV1&table=ATTLOG&Stamp=100", "1001\t2024-03-05 08:01:02\t1\t15\t0\t0\t0\n");

            Assert.Equal("OK: 1", answer);
            AttLogModel log = Assert.Single(logs);
            Assert.Equal("1001", log.PIN);
            Assert.Equal(new DateTime(2024, 3, 5, 8, 1, 2), log.AttTime);
            Assert.Equal("1", log.Status);
            Assert.Equal("15", log.Verify);
            Assert.Equal("DEV1", log.DeviceID);
            // The raw request text, with its request line and body, reaches OnReceiveDataEvent.
            Assert.Contains(received, r => r.StartsWith("POST /iclock/cdata?SN=DEV1&table=ATTLOG") && r.Contains("1001\t2024-03-05 08:01:02"));
            Assert.Contains(sent, s => s.Contains("OK: 1"));
            Assert.Empty(errors);
        }

        [Fact]
        public void PushedOperationLinesRaiseTheirRecords()
        {
            List<OpLogModel> oplogs = new List<OpLogModel>();
            List<UserInfoModel> users = new List<UserInfoModel>();
            List<FPVer10Model> fps = new List<FPVer10Model>();
            List<FaceModel> faces = new List<FaceModel>();
            List<BioData> bios = new List<BioData>();
            client.OnNewOpLog += oplogs.Add;
            client.OnNewUser += users.Add;
            client.OnNewFPVer10 += fps.Add;
            client.OnNewFace += faces.Add;
            client.OnNewBIODATA += bios.Add;

            // Six lines of different kinds are sent, but the reply counts five; the first five
            // lines each raise one event of their kind, as the Single checks below require.
            string answer = Post("/iclock/cdata?SN=DEV1&table=OPERLOG&Stamp=7",
                "OPLOG 6\t0\t2024-03-05 09:00:00\t1001\t2\t0\t0\n" +
                "USER PIN=1001\tName=Ana Lee\tPri=14\tPasswd=12\tCard=[55]\tGrp=1\tTZ=0001\n" +
                "FP PIN=1001\tFID=2\tSize=8\tValid=1\tTMP=QUJDRA==\n" +
                "FACE PIN=1001\tFID=0\tSIZE=4\tVALID=1\tTMP=RkFDRQ==\n" +
                "BIODATA Pin=1001\tNo=0\tIndex=3\tValid=1\tDuress=0\tType=9\tMajorVer=5\tMinorVer=8\tFormat=0\tTmp=Qk8=\n" +
                "USERPIC PIN=1001\tFileName=1001.jpg\tSize=0\tContent=\n");

            Assert.Equal("OK: 5", answer);
            Assert.Equal("6", oplogs.Single().OpType);
            Assert.Equal("1001", oplogs.Single().Obj1);
            UserInfoModel user = users.Single();
            // USER fields map by name: Card goes to IDCard, and the serial from the query string
            // becomes DevSN.
            Assert.Equal(new[] { "1001", "Ana Lee", "14", "12", "[55]", "DEV1" }, new[] { user.PIN, user.UserName, user.Pri, user.Passwd, user.IDCard, user.DevSN });
            Assert.Equal("QUJDRA==", fps.Single().TmpStr);
            // Size is parsed as an integer, while the template keeps the Base64 text that was
            // sent.
            Assert.Equal(8, fps.Single().Size);
            Assert.Equal("RkFDRQ==", faces.Single().TmpStr);
            Assert.Equal(3, bios.Single().Index);
            Assert.Equal("9", bios.Single().Type);
            Assert.Empty(errors);
        }

        [Fact]
        public void PushedPhotoIsSavedUnderCapture()
        {
            List<string> photos = new List<string>();
            client.OnAttPhoto += photos.Add;
            byte[] jpeg = { 0xFF, 0xD8, 0x00, 0x01, 0xFF, 0xD9 };
            // The header ends with a NUL byte. The bytes after it are the image, which is written
            // to a file under Capture named after the PIN value.
            byte[] head = Encoding.ASCII.GetBytes("PIN=20240305080102-1001.jpg\nSN=DEV1\nsize=6\nCMD=uploadphoto\0");

            byte[] answer = Post("/iclock/cdata?SN=DEV1&table=ATTPHOTO&Stamp=3", head.Concat(jpeg).ToArray());

            // The photo table is answered with a bare OK, not a line count.
            Assert.Equal("OK", Encoding.ASCII.GetString(answer));
            string path = photos.Single();
            Assert.EndsWith(Path.Combine("Capture", "20240305080102-1001.jpg"), path);
            Assert.Equal(jpeg, File.ReadAllBytes(path));
            File.Delete(path);
        }

        [Fact]
        public void UnknownSerialIsAnnouncedAndToldItsOptions()
        {
            List<string> machines = new List<string>();
            client.OnNewMachine += machines.Add;

            // A GET with options=all is the device's first contact. The serial is raised through
            // OnNewMachine, and the reply is the options block.
            string answer = Get("/iclock/cdata?SN=NEW7&options=all&pushver=2.4.1");

            Assert.Equal("NEW7", machines.Single());
            Assert.StartsWith("GET OPTION FROM: NEW7\n", answer);
            Assert.Contains("\nATTLOGStamp=", answer);
            Assert.Contains("\nTransFlag=", answer);
        }

        [Fact]
        public void MalformedBodyIsReportedAndServingGoesOn()
        {
            List<AttLogModel> logs = new List<AttLogModel>();
            client.OnNewAttLog += logs.Add;

            // Two bad lines: one has a time that does not parse, and the other has only a PIN.
            // Each raises one error and neither is counted.
            string bad = Post("/iclock/cdata?SN=DEV1&table=ATTLOG", "1001\tyesterday\n1002\n");
            // A line with only four fields is enough to be accepted.
            string good = Post("/iclock/cdata?SN=DEV1&table=ATTLOG", "1003\t2024-03-05 10:00:00\t0\t1\n");

            Assert.Equal("OK: 0", bad);
            // Errors are counted per line, not per request.
            Assert.Equal(2, errors.Count);
            Assert.Equal("OK: 1", good);
            Assert.Equal("1003", logs.Single().PIN);
        }

        [Fact]
        public void StopFreesThePort()
        {
            // One request is served first, so the stop is tested on a listener that has already
            // handled a connection.
            Get("/iclock/cdata?SN=DEV1&options=all");

            client.StopListening();
            // StopListening must let the listening thread finish within five seconds.
            Assert.True(thread.Join(5000));
            Assert.False(client.Listening);

            // A second listener on the same address and port can serve only if the first one has
            // released the socket.
            ListenClient again = new ListenClient { ServerIP = client.ServerIP, Port = client.Port };
            Start(again);
            try
            {
                Assert.StartsWith("GET OPTION FROM: DEV1", Get("/iclock/cdata?SN=DEV1&options=all"));
            }
            finally
            {
                again.StopListening();
            }
        }
    }
}
