// Stand-in for Microsoft SQL Server: a TDS server on 127.0.0.1 that hands each statement on to SQLite (one SQLite file per database).
//   dotnet SqlServer.dll --port 14330 --data DIR
// The SQL logins come from logins.txt beside this program (lines "user=password").
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using SqlServerStandIn;

int port = 1433;
string data = "data";
var logins = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
for (int i = 0; i + 1 < args.Length; i += 2)
{
    switch (args[i])
    {
        case "--port": port = int.Parse(args[i + 1]); break;
        case "--data": data = args[i + 1]; break;
        default: Console.Error.WriteLine("usage: SqlServer --port N --data DIR"); return 2;
    }
}
foreach (var line in File.ReadAllLines(Path.Combine(AppContext.BaseDirectory, "logins.txt")))
{
    int eq = line.IndexOf('=');
    if (eq > 0 && !line.TrimStart().StartsWith('#')) logins[line.Substring(0, eq).Trim()] = line.Substring(eq + 1);
}
var catalog = new Catalog(data);
var listener = new TcpListener(IPAddress.Loopback, port);
listener.Start();
Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, data in {Path.GetFullPath(data)}, {logins.Count} login(s)");
while (true)
{
    var client = listener.AcceptTcpClient();
    new Thread(() =>
    {
        using (client)
        using (var session = new Session(client.GetStream(), catalog, logins))
        {
            try { session.Run(); }
            catch (Exception e) when (e is IOException || e is SocketException || e is ObjectDisposedException) { }
            catch (Exception e) { Console.Error.WriteLine(e); }
        }
    }) { IsBackground = true }.Start();
}
