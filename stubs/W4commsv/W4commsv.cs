// Stands in for the WEDS4 comm server (the COM class WEDS4_CommSV.W4commsv) that talks to Amano/WEDS
// clocks over the network. There is no clock and no COM here: the clock is a folder, named by the
// appSettings key "W4commsv.Device", that holds the clock's files under their remote names (its
// punch log is updata\wdjl.wds there). LineZd connects to it, UploadFile fetches a file from it,
// DwloadFile sends one to it, DeleteFile removes one. RunEvent is the clock's answer to the last
// command: "ok" or "error" after a connect or a fetch; a file sent is answered only when it fails.
using System;
using System.Configuration;
using System.IO;

namespace WEDS4_CommSV
{
    public class W4commsv
    {
        private string device;

        public int NetPort { get; set; }

        public int OverTime { get; set; }

        public string LPath { get; set; }

        public string RunEvent { get; private set; } = "";

        public void LineZd(string ip, string cmd)
        {
            string folder = ConfigurationManager.AppSettings["W4commsv.Device"];
            if (!string.IsNullOrEmpty(folder))
                folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder);
            device = !string.IsNullOrEmpty(ip) && !string.IsNullOrEmpty(folder) && Directory.Exists(folder) ? folder : null;
            RunEvent = device == null ? "error" : "ok";
        }

        public void CloseZd()
        {
            device = null;
        }

        public void Free()
        {
            CloseZd();
        }

        // Fetches the clock's file `remote` to `local` (a folder when it ends with a separator).
        public void UploadFile(string local, string remote)
        {
            RunEvent = Transfer(() =>
            {
                string target = LocalPath(local);
                if (target.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    target = Path.Combine(target, Path.GetFileName(RemotePath(remote)));
                }

                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(RemotePath(remote), target, true);
            }) ? "ok" : "error";
        }

        // Sends the file `local` to the clock as `remote`.
        public void DwloadFile(string local, string remote)
        {
            RunEvent = Transfer(() =>
            {
                string target = RemotePath(remote);
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(LocalPath(local), target, true);
            }) ? "" : "error";
        }

        public void DeleteFile(string remote)
        {
            RunEvent = Transfer(() => File.Delete(RemotePath(remote))) ? "ok" : "error";
        }

        // The clock keeps its files as plain text, so a line needs no decoding.
        public string OptStr(string s)
        {
            return s;
        }

        private bool Transfer(Action action)
        {
            if (device == null)
            {
                return false;
            }

            try
            {
                action();
                return true;
            }
            catch (IOException)
            {
                return false;
            }
            catch (UnauthorizedAccessException)
            {
                return false;
            }
        }

        private string RemotePath(string remote)
        {
            string[] parts = remote.Split(new[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);
            return Path.Combine(device, Path.Combine(parts));
        }

        private static string LocalPath(string local)
        {
            return local.Replace('\\', Path.DirectorySeparatorChar).Replace('/', Path.DirectorySeparatorChar);
        }
    }
}
