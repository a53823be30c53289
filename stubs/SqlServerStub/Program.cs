// Stand-in for Microsoft SQL Server for this project's code: the program. Listens for TDS on a TCP port (default 1433)
// and answers SQL Browser (SSRP) look-ups on UDP 1434 for any instance name with that port.
// Start: dotnet SqlServerStub.dll --port 1433 --data ./sqldata [--parent PID: exit when that process ends]
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStub
{
    static class Program
    {
        static int Main(string[] args)
        {
            int port = 1433; string data = "sqldata";
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--data") data = args[++i];
                else if (args[i] == "--parent") Watch(int.Parse(args[++i]));
            }
            data = Path.GetFullPath(data);
            Directory.CreateDirectory(data);
            var listener = new TcpListener(IPAddress.Any, port);
            listener.Start();
            port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(() => Browser(port)) { IsBackground = true }.Start();
            Console.WriteLine("SQL Server stand-in listening on port " + port + ", data in " + data);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                client.NoDelay = true;
                new Thread(() => new TdsSession(client.GetStream(), data).Run()) { IsBackground = true }.Start();
            }
        }

        /// <summary>Ends this process when the process that started it (a test run) has gone.</summary>
        static void Watch(int pid)
        {
            new Thread(() =>
            {
                while (true)
                {
                    Thread.Sleep(1000);
                    try { using var p = System.Diagnostics.Process.GetProcessById(pid); if (p.HasExited) Environment.Exit(0); }
                    catch (ArgumentException) { Environment.Exit(0); }
                }
            }) { IsBackground = true }.Start();
        }

        /// <summary>SSRP: answers an instance look-up (0x02, 0x03, 0x04 + name) with this server's TCP port.</summary>
        static void Browser(int port)
        {
            UdpClient udp;
            try { udp = new UdpClient(new IPEndPoint(IPAddress.Any, 1434)); }
            catch (SocketException) { Console.WriteLine("UDP 1434 is taken: no SQL Browser answers from this instance"); return; }
            while (true)
            {
                try
                {
                    var from = new IPEndPoint(IPAddress.Any, 0);
                    var req = udp.Receive(ref from);
                    if (req.Length == 0 || req[0] < 2 || req[0] > 4) continue;
                    string inst = req[0] == 4 ? Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0') : "MSSQLSERVER";
                    string text = "ServerName;" + Dns.GetHostName() + ";InstanceName;" + inst + ";IsClustered;No;Version;15.0.2000.5;tcp;" + port + ";;";
                    var body = Encoding.ASCII.GetBytes(text);
                    var resp = new byte[3 + body.Length];
                    resp[0] = 0x05; resp[1] = (byte)body.Length; resp[2] = (byte)(body.Length >> 8);
                    Buffer.BlockCopy(body, 0, resp, 3, body.Length);
                    udp.Send(resp, resp.Length, from);
                }
                catch (Exception e) { Console.Error.WriteLine("SSRP: " + e.Message); }
            }
        }
    }
}
