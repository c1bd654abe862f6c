/*
 * Runs a small HTTP server for the devices' push protocol. StartListening accepts one connection
 * at a time. ProcessRequest reads the connection's header and body off the stream, hands them
 * through OnOwner to Answer, and writes the response back before the connection is disposed.
 * Answer picks a handler by URL path: GetOptions for the handshake, PushData for pushed records,
 * GetRequest for polls that collect queued commands, and DeviceCmdReply for command results.
 * Records reach the program only as events, while the handlers read and update device and command
 * rows through DeviceDal and DeviceCmdDal in the database looked up from the device serial.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Dal;
using Model;

namespace SelsaVio.Commu
{
    /// <summary>
    /// The device push server: answers the devices' HTTP requests on ServerIP:Port (/iclock/cdata,
    /// /iclock/getrequest, /iclock/devicecmd) and raises what they push as events. StartListening
    /// blocks until StopListening, so it is run on its own thread; requests are served one at a
    /// time, each one's events on the thread that created the listener when that one has a
    /// synchronization context (a window's), else on the listening thread.
    /// </summary>
    public class ListenClient
    {
        public delegate void ErrorEvent(string errMessage);
        public delegate void NewAttLogEvent(AttLogModel attlog);
        public delegate void NewOpLogEvent(OpLogModel oplog);
        public delegate void NewUserEvent(UserInfoModel user);
        public delegate void NewFPVer9Event(FPVer9Model fpver9);
        public delegate void NewFPVer10Event(FPVer10Model fpver10);
        public delegate void NewFaceEvent(FaceModel face);
        public delegate void NewBIODATAEvent(BioData biodata);
        public delegate void AttPhotoEvent(string Path);
        public delegate void DeviceSyncEvent(DeviceModel device);
        public delegate void NewMachineEvent(string sn);
        public delegate void SendDataEvent(string Data);
        public delegate void ReceiveDataEvent(string Data);

        public event ErrorEvent OnError;
        public event NewAttLogEvent OnNewAttLog;
        public event NewOpLogEvent OnNewOpLog;
        public event NewUserEvent OnNewUser;
        public event NewFPVer9Event OnNewFPVer9;
        public event NewFPVer10Event OnNewFPVer10;
        public event NewFaceEvent OnNewFace;
        public event NewBIODATAEvent OnNewBIODATA;
        public event AttPhotoEvent OnAttPhoto;
        public event DeviceSyncEvent OnDeviceSync;
        public event NewMachineEvent OnNewMachine;
        public event SendDataEvent OnSendDataEvent;
        public event ReceiveDataEvent OnReceiveDataEvent;

        /// <summary>
        /// Both must be set before StartListening, which parses ServerIP as a literal address.
        /// </summary>
        public string ServerIP = "";
        public int Port = 8081;

        /// <summary>
        /// Volatile because StopListening clears it from another thread while the accept loop reads
        /// it.
        /// </summary>
        private volatile bool listening = false;
        private TcpListener listener = null;
        // The thread that creates the listener (MainForm's window thread) gets the events, so
        // that the handlers can update the screens.
        private readonly SynchronizationContext owner = SynchronizationContext.Current;

        public bool Listening
        {
            get { return listening; }
        }

        public void StartListening()
        {
            try
            {
                listener = new TcpListener(IPAddress.Parse(ServerIP), Port);
                listener.Start();
                listening = true;
                while (listening)
                {
                    // Disposing the client after each request closes the connection, as the
                    // Connection: close header of every answer tells the device. The next device
                    // is accepted only after that.
                    using (TcpClient tcp = listener.AcceptTcpClient())
                    {
                        try
                        {
                            // A device that stops sending mid-request makes a read throw after 30
                            // seconds. That is reported as a connection error, and the loop goes
                            // back to accepting.
                            tcp.ReceiveTimeout = 30000;
                            ProcessRequest(tcp.GetStream());
                        }
                        catch (Exception ex)
                        {
                            OnOwner(() => OnError?.Invoke("Connection error: " + ex.Message + "\r\n"));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // AcceptTcpClient throws once StopListening has stopped the listener: that is no error.
                if (listening)
                    OnOwner(() => OnError?.Invoke("Listen error: " + ex.Message + "\r\n"));
            }
            // Reached on every way out, so Listening reads false once the loop has ended.
            listening = false;
        }

        public void StopListening()
        {
            // The flag is cleared before Stop, so the exception that Stop causes in
            // AcceptTcpClient is seen with listening false and is not reported.
            listening = false;
            if (listener != null)
                listener.Stop();
        }

        /// <summary>
        /// Serves one HTTP request of a device and closes the connection: the request line and
        /// headers, then as many body bytes as Content-Length says.
        /// </summary>
        private void ProcessRequest(NetworkStream stream)
        {
            // The header is read one byte at a time up to the blank line, so no body byte is taken
            // before Content-Length is known; each byte becomes one char.
            string head = "";
            while (!head.EndsWith("\r\n\r\n"))
            {
                int b = stream.ReadByte();
                // A connection that closes before the blank line gets no response.
                if (b < 0)
                    return;
                head += (char)b;
            }
            string[] lines = head.Split(new string[] { "\r\n" }, StringSplitOptions.None);
            Dictionary<string, string> headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            // Each header line is split at its first colon, so "Host: x:8081" keeps the value
            // "x:8081". A repeated header keeps its last value, and names match in any case.
            foreach (string line in lines)
                if (line.IndexOf(':') > 0)
                    headers[line.Substring(0, line.IndexOf(':'))] = line.Substring(line.IndexOf(':') + 1).Trim();

            // A device that sends Expect: 100-continue waits for this interim reply before it
            // sends the body.
            if (Val(headers, "Expect").ToLower() == "100-continue")
                Write(stream, "HTTP/1.1 100 Continue\r\n\r\n");
            byte[] body = new byte[CommonClass.T11.AsIntegerF(Val(headers, "Content-Length"))];
            // Read may return fewer bytes than asked, so it repeats until the body is full, and a
            // return of 0 means the device closed early. With Content-Length 5 and reads of 3 and
            // then 2 bytes, read goes 0, 3, 5.
            for (int read = 0, n; read < body.Length; read += n)
                if ((n = stream.Read(body, read, body.Length - read)) == 0)
                    throw new EndOfStreamException("body cut short");

            string response = null;
            // Answer runs on the owner thread and Send waits for it, so response is set before
            // Write uses it; the handlers and database calls all run there.
            OnOwner(() => response = Answer(head, lines[0], body));
            Write(stream, response);
        }

        /// <summary>
        /// Raises the request as received, answers it by its path and raises the answer as sent.
        /// </summary>
        private string Answer(string head, string firstLine, byte[] body)
        {
            string answer = "OK";
            string status = "200 OK";
            try
            {
                // A request line "POST /iclock/cdata?SN=X&table=ATTLOG HTTP/1.1" splits into
                // method, URL and protocol.
                string[] requestLine = firstLine.Split(' ');
                // The raw request for the comm panel; a photo is shown up to its binary part.
                string bodyText = Encoding.UTF8.GetString(body);
                int zero = bodyText.IndexOf('\0');
                // Raised before the request is handled, so the raw request is shown even when
                // handling fails.
                OnReceiveDataEvent?.Invoke(head + (zero >= 0 ? bodyText.Substring(0, zero) : bodyText) + "\r\n");

                string url = requestLine[1];
                // The path is lowercased for matching, while query keys match in any case through
                // Pairs.
                string path = (url.IndexOf('?') < 0 ? url : url.Substring(0, url.IndexOf('?'))).ToLower();
                Dictionary<string, string> query = Pairs(url.IndexOf('?') < 0 ? "" : url.Substring(url.IndexOf('?') + 1), '&');
                // The keys are copied into a new list because values are replaced while looping.
                // '+' becomes a space before unescaping, so "a+b%2C" turns into "a b,".
                foreach (string key in new List<string>(query.Keys))
                    query[key] = Uri.UnescapeDataString(query[key].Replace('+', ' '));

                string sn = Val(query, "SN");
                // Every handler works in the database found for this serial; device is null for a
                // serial not yet recorded there.
                string db = SqliteHelper2.GetCurrentDBName(sn, "");
                DeviceModel device = DeviceDal.Get(db, sn);

                // GET on cdata is the handshake, and any other method on cdata carries data; an
                // unmatched path keeps the answer OK.
                if (path.EndsWith("/cdata") && requestLine[0] == "GET")
                    answer = GetOptions(db, sn, device, Val(query, "pushver"));
                else if (path.EndsWith("/cdata"))
                    answer = PushData(db, sn, device, Val(query, "table").ToUpper(), Val(query, "Stamp"), body, bodyText);
                else if (path.EndsWith("/getrequest"))
                    answer = GetRequest(db, sn, device, Val(query, "INFO"));
                else if (path.EndsWith("/devicecmd"))
                    answer = DeviceCmdReply(db, bodyText);
            }
            catch (Exception ex)
            {
                // Any handler failure gives the device a 500 with body ERROR and raises an error
                // naming the request line.
                status = "500 Internal Server Error";
                answer = "ERROR";
                OnError?.Invoke(firstLine + ": " + ex.Message + "\r\n");
            }

            // Content-Length counts the answer's UTF-8 bytes, which exceeds its char count when it
            // holds non-ASCII text.
            string response = "HTTP/1.1 " + status + "\r\nContent-Type: text/plain\r\nContent-Length: " + Encoding.UTF8.GetByteCount(answer) +
                "\r\nConnection: close\r\n\r\n" + answer;
            // Raised before the response is written, so it appears even if the write then fails.
            OnSendDataEvent?.Invoke(response + "\r\n");
            return response;
        }

        private void OnOwner(Action action)
        {
            // With no captured context the action runs at once on the listening thread.
            if (owner == null)
                action();
            else
                owner.Send(delegate { action(); }, null);
        }

        private static void Write(NetworkStream stream, string text)
        {
            byte[] data = Encoding.UTF8.GetBytes(text);
            stream.Write(data, 0, data.Length);
        }

        /// <summary>
        /// The device's first request: it is told its push options from its Device record. An
        /// unknown serial is announced first, so that a handler can register it.
        /// </summary>
        private string GetOptions(string db, string sn, DeviceModel device, string pushVer)
        {
            // An unknown serial is announced and then read again, in case a handler stored it. If
            // it is still absent, a model holding only the serial supplies the options.
            if (device == null)
            {
                OnNewMachine?.Invoke(sn);
                device = DeviceDal.Get(db, sn) ?? new DeviceModel { DevSN = sn };
            }
            // The push version and request time are set on the model and passed to OnDeviceSync;
            // nothing here stores them.
            device.PushVersion = pushVer;
            device.LastRequestTime = DateTime.Now;
            OnDeviceSync?.Invoke(device);

            // Each option is a key=value line ended by \n, and the three stamps are the ones
            // PushData stored from earlier pushes.
            return "GET OPTION FROM: " + sn +
                "\nATTLOGStamp=" + device.ATTLOGStamp +
                "\nOPERLOGStamp=" + device.OPERLOGStamp +
                "\nATTPHOTOStamp=" + device.ATTPHOTOStamp +
                "\nErrorDelay=" + device.ErrorDelay +
                "\nDelay=" + device.Delay +
                "\nTransTimes=" + device.TransTimes +
                "\nTransInterval=" + device.TransInterval +
                "\nTransFlag=" + device.TransFlag +
                "\nTimeZone=" + device.TimeZone +
                "\nRealtime=" + device.Realtime +
                "\nEncrypt=" + device.Encrypt +
                "\nServerVer=" + ServerInfo.VERSIONPush + "\n";
        }

        /// <summary>
        /// A pushed table: ATTLOG lines, an ATTPHOTO file, or OPERLOG-style lines each led by its
        /// kind (OPLOG, USER, FP, FACE, BIODATA). A bad line is reported and skipped; the answer
        /// counts the records taken.
        /// </summary>
        private string PushData(string db, string sn, DeviceModel device, string table, string stamp, byte[] body, string bodyText)
        {
            // A photo body is binary, so it is saved whole rather than split into lines.
            if (table == "ATTPHOTO")
            {
                OnAttPhoto?.Invoke(SavePhoto(db, body));
                // The stamp is stored only for a device already in the database.
                if (device != null)
                    DeviceDal.UpdateATTPHOTOStamp(db, stamp, sn);
                return "OK";
            }

            int count = 0;
            // Splitting on both CR and LF with empty entries removed makes CRLF and LF bodies give
            // the same lines.
            foreach (string line in bodyText.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                try
                {
                    // Every ATTLOG line is taken as a punch. In other tables, a line of an unknown
                    // kind is skipped without being counted.
                    if (table == "ATTLOG")
                        OnNewAttLog?.Invoke(ParseAttLog(sn, device, line));
                    else if (!ParseOperLine(sn, device, line))
                        continue;
                    count++;
                }
                catch (Exception ex)
                {
                    // A bad line is reported and the loop goes on, so three lines with one bad one
                    // give "OK: 2".
                    OnError?.Invoke(table + " " + sn + " bad line \"" + line + "\": " + ex.Message + "\r\n");
                }
            }

            // Only ATTLOG and OPERLOG carry stamps; other tables are counted without storing one.
            if (device != null && table == "ATTLOG")
                DeviceDal.UpdateATTLOGStamp(db, stamp, sn);
            else if (device != null && table == "OPERLOG")
                DeviceDal.UpdateOPERLOGStamp(db, stamp, sn);
            return "OK: " + count;
        }

        /// <summary>
        /// One punch: PIN, time, status, verify mode, work code, two reserved fields, and on newer
        /// firmware the mask flag and temperature, tab-separated.
        /// </summary>
        private AttLogModel ParseAttLog(string sn, DeviceModel device, string line)
        {
            string[] f = line.Split('\t');
            AttLogModel attlog = new AttLogModel();
            // PIN and time are required: a line with fewer than two fields throws, and PushData
            // reports it as bad.
            attlog.PIN = f[0].Trim();
            attlog.AttTime = ParseTime(f[1]);
            attlog.Status = Col(f, 2);
            attlog.Verify = Col(f, 3);
            attlog.WorkCode = Col(f, 4);
            attlog.Reserved1 = Col(f, 5);
            attlog.Reserved2 = Col(f, 6);
            // Columns that older firmware leaves out read as empty strings through Col.
            attlog.MaskFlag = CommonClass.T11.AsIntegerF(Col(f, 7));
            attlog.Temprature = Col(f, 8);
            attlog.DeviceID = sn;
            attlog.DeviceName = device == null ? "" : device.DevName;
            return attlog;
        }

        /// <summary>
        /// Raises the record of one OPERLOG-style line; false for a kind this server does not take.
        /// </summary>
        private bool ParseOperLine(string sn, DeviceModel device, string line)
        {
            // The kind is the text before the first space, so "USER PIN=1\tName=A" gives kind USER
            // and rest "PIN=1\tName=A".
            int space = line.IndexOf(' ');
            string kind = space < 0 ? line : line.Substring(0, space);
            string rest = space < 0 ? "" : line.Substring(space + 1);

            if (kind == "OPLOG")
            {
                // OPLOG fields are positional and tab-separated, with type, operator and time
                // required; the other kinds are tab-separated key=value pairs.
                string[] f = rest.Split('\t');
                OpLogModel oplog = new OpLogModel();
                oplog.OpType = f[0].Trim();
                oplog.Operator = f[1];
                oplog.OpTime = ParseTime(f[2]);
                oplog.Obj1 = Col(f, 3);
                oplog.Obj2 = Col(f, 4);
                oplog.Obj3 = Col(f, 5);
                oplog.Obj4 = Col(f, 6);
                oplog.DeviceID = sn;
                OnNewOpLog?.Invoke(oplog);
                return true;
            }

            Dictionary<string, string> v = Pairs(rest, '\t');
            if (kind == "USER")
            {
                UserInfoModel user = new UserInfoModel();
                // PIN is required: without it the lookup throws and PushData reports the line,
                // while any other missing key reads as empty.
                user.PIN = v["PIN"];
                user.UserName = Val(v, "Name");
                user.Pri = Val(v, "Pri");
                user.Passwd = Val(v, "Passwd");
                user.IDCard = Val(v, "Card");
                user.Grp = Val(v, "Grp");
                user.TZ = Val(v, "TZ");
                user.Verify = CommonClass.T11.AsIntegerF(Val(v, "Verify"));
                user.StartTime = Val(v, "StartDatetime");
                user.EndTime = Val(v, "EndDatetime");
                user.DevSN = sn;
                OnNewUser?.Invoke(user);
            }
            else if (kind == "FP" || kind == "FACE")
            {
                // A template's algorithm is the one the device reported (INFO) in its record.
                FPVer9Model tmp = kind == "FACE" ? new FaceModel()
                    : device != null && device.DevFPVersion == "9" ? new FPVer9Model() : new FPVer10Model();
                tmp.PIN = v["PIN"];
                tmp.FID = Val(v, "FID");
                tmp.Size = CommonClass.T11.AsIntegerF(Val(v, "Size"));
                tmp.Valid = Val(v, "Valid");
                tmp.TmpStr = Val(v, "TMP");
                tmp.DevSN = sn;
                // FaceModel is tested first and FPVer9Model is the fallback, because all three
                // types are held in an FPVer9Model variable. An FP line from an unknown device, or
                // from one whose algorithm is not "9", becomes FPVer10Model.
                if (tmp is FaceModel)
                    OnNewFace?.Invoke((FaceModel)tmp);
                else if (tmp is FPVer10Model)
                    OnNewFPVer10?.Invoke((FPVer10Model)tmp);
                else
                    OnNewFPVer9?.Invoke(tmp);
            }
            else if (kind == "BIODATA")
            {
                BioData bio = new BioData();
                // The key is spelled Pin here, but Pairs matches keys in any case.
                bio.PIN = v["Pin"];
                bio.No = Val(v, "No");
                bio.Index = CommonClass.T11.AsIntegerF(Val(v, "Index"));
                bio.Valid = CommonClass.T11.AsIntegerF(Val(v, "Valid"));
                bio.Duress = Val(v, "Duress");
                bio.Type = Val(v, "Type");
                bio.MajorVer = CommonClass.T11.AsIntegerF(Val(v, "MajorVer"));
                bio.MinorVer = CommonClass.T11.AsIntegerF(Val(v, "MinorVer"));
                bio.Format = Val(v, "Format");
                bio.TmpStr = Val(v, "Tmp");
                bio.DevSN = sn;
                OnNewBIODATA?.Invoke(bio);
            }
            else
                return false;
            return true;
        }

        /// <summary>
        /// An ATTPHOTO body is "PIN=name.jpg\nSN=…\nsize=…\nCMD=uploadphoto" and a NUL, then the
        /// JPEG; it is saved as Capture\&lt;db&gt;&lt;name&gt;, where the Att Photo tab looks.
        /// </summary>
        private string SavePhoto(string db, byte[] body)
        {
            // The text header ends at the first NUL. A body with no NUL makes the read below
            // throw, so the request is answered with an error.
            int zero = Array.IndexOf(body, (byte)0);
            string fileName = "";
            foreach (string line in Encoding.ASCII.GetString(body, 0, zero).Split('\n'))
                if (line.StartsWith("PIN=", StringComparison.OrdinalIgnoreCase))
                    fileName = Path.GetFileName(line.Substring(4).Trim());
            if (fileName == "")
                throw new FormatException("photo without PIN=name");

            // The folder is relative to the process's current directory at the time of the push.
            string dir = Path.Combine(Directory.GetCurrentDirectory(), "Capture");
            if (!Directory.Exists(dir))
                Directory.CreateDirectory(dir);
            // The database name is prefixed without a separator, so db "Main" and name "1_x.jpg"
            // give Capture\Main1_x.jpg. An existing file of that name is overwritten.
            string file = Path.Combine(dir, db + fileName);
            using (FileStream fs = new FileStream(file, FileMode.Create))
                fs.Write(body, zero + 1, body.Length - zero - 1);
            return file;
        }

        /// <summary>
        /// The device's poll. INFO (firmware, users, fingerprints, punches, IP, fingerprint
        /// algorithm, …) updates its record as shown; the answer is its next queued command as
        /// "C:ID:command", or OK.
        /// </summary>
        private string GetRequest(string db, string sn, DeviceModel device, string info)
        {
            if (!string.IsNullOrEmpty(info))
            {
                // INFO is comma-separated in a fixed order: firmware, users, fingerprints,
                // punches, IP, fingerprint algorithm. Missing trailing fields read as empty.
                string[] f = info.Split(',');
                // A serial not in the database gets a fresh model, which is passed to OnDeviceSync
                // but not stored here.
                if (device == null)
                    device = new DeviceModel { DevSN = sn };
                device.DevFirmwareVersion = f[0];
                device.UserCount = CommonClass.T11.AsIntegerF(Col(f, 1));
                device.FpCount = CommonClass.T11.AsIntegerF(Col(f, 2));
                device.AttCount = CommonClass.T11.AsIntegerF(Col(f, 3));
                device.DevIP = Col(f, 4);
                device.DevFPVersion = Col(f, 5);
                device.LastRequestTime = DateTime.Now;
                OnDeviceSync?.Invoke(device);
            }

            // A command whose TransTime is still MinValue has not been sent. The first such
            // command for this serial, in the order Get returns, is taken, so each poll delivers
            // at most one.
            DeviceCmdModel cmd = DeviceCmdDal.Get(db).Find(c => c.DevSN == sn && c.TransTime == DateTime.MinValue);
            if (cmd == null)
                return "OK";
            // Marking it sent before answering makes the next poll take the next command; command
            // 7 with content "INFO" is answered "C:7:INFO".
            cmd.TransTime = DateTime.Now;
            DeviceCmdDal.Update(db, cmd);
            return "C:" + cmd.ID + ":" + cmd.Content;
        }

        /// <summary>
        /// The device's replies, one a line: "ID=…&amp;Return=…&amp;CMD=…", stored with the command.
        /// </summary>
        private string DeviceCmdReply(string db, string bodyText)
        {
            foreach (string line in bodyText.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                Dictionary<string, string> v = Pairs(line, '&');
                // ID is required, and a line without it makes the whole request get the error
                // answer. "ID=7&Return=0&CMD=DATA" stores Return 0 and the reply time on command
                // 7.
                int id = CommonClass.T11.AsIntegerF(v["ID"]);
                DeviceCmdModel cmd = DeviceCmdDal.Get(db).Find(c => c.ID == id);
                cmd.ResponseTime = DateTime.Now;
                cmd.ReturnValue = Val(v, "Return");
                DeviceCmdDal.Update(db, cmd);
            }
            return "OK";
        }

        private static DateTime ParseTime(string s)
        {
            // Only the exact pattern yyyy-MM-dd HH:mm:ss with two-digit fields is accepted;
            // anything else throws FormatException, which marks the line as bad.
            return DateTime.ParseExact(s.Trim(), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        private static string Col(string[] f, int i)
        {
            // A column beyond the end reads as empty, so shorter lines still parse.
            return i < f.Length ? f[i].Trim() : "";
        }

        /// <summary>"key=value" fields split at the first '='; keys in any case.</summary>
        private static Dictionary<string, string> Pairs(string text, char separator)
        {
            Dictionary<string, string> v = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string pair in text.Split(separator))
            {
                int eq = pair.IndexOf('=');
                // Pieces are split at the first '=', so "TMP=ab==" gives key TMP and value "ab==".
                // A piece without '=' or with an empty key is dropped, and a repeated key keeps
                // its last value.
                if (eq > 0)
                    v[pair.Substring(0, eq)] = pair.Substring(eq + 1);
            }
            return v;
        }

        private static string Val(Dictionary<string, string> v, string key)
        {
            string s;
            // A missing key reads as an empty string, so callers can compare or convert without a
            // null check.
            return v.TryGetValue(key, out s) ? s : "";
        }
    }
}
