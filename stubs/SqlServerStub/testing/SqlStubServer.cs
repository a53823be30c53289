// Test helper for the SQL Server stand-in (stubs/SqlServerStub): starts the stand-in on a free port with a fresh data
// folder, gives connection strings, runs T-SQL script files split on "go" lines, and stops it on Dispose.
// Test projects include this file: <Compile Include="../../stubs/SqlServerStub/testing/SqlStubServer.cs" Link="SqlStubServer.cs" />
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlStub
{
    public sealed class SqlStubServer : IDisposable
    {
        Process proc;
        public int Port { get; private set; }
        public string DataDir { get; private set; }

        /// <summary>Starts the stand-in (building it first if its dll is missing) and waits until its port accepts.</summary>
        public static SqlStubServer Start()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (root != null && !File.Exists(Path.Combine(root, "Signage.slnx"))) root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
            if (root == null) throw new InvalidOperationException("Signage.slnx not found above " + AppDomain.CurrentDomain.BaseDirectory);
            string dll = Path.Combine(root, "stubs", "SqlServerStub", "bin", "Debug", "net10.0", "SqlServerStub.dll");
            if (!File.Exists(dll))
                Run("dotnet", "build \"" + Path.Combine(root, "stubs", "SqlServerStub", "SqlServerStub.csproj") + "\" -c Debug", true);
            var s = new SqlStubServer();
            var l = new TcpListener(IPAddress.Loopback, 0); l.Start(); s.Port = ((IPEndPoint)l.LocalEndpoint).Port; l.Stop();
            s.DataDir = Path.Combine(Path.GetTempPath(), "sqlstub-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(s.DataDir);
            s.proc = Run("dotnet", "\"" + dll + "\" --port " + s.Port + " --data \"" + s.DataDir + "\" --parent " + Process.GetCurrentProcess().Id, false);
            for (int i = 0; i < 300; i++)
            {
                try { using (var c = new TcpClient()) { c.Connect(IPAddress.Loopback, s.Port); return s; } }
                catch (SocketException) { if (s.proc.HasExited) break; Thread.Sleep(100); }
            }
            s.Dispose();
            throw new InvalidOperationException("SQL Server stand-in did not start on port " + s.Port);
        }

        static Process Run(string file, string args, bool wait)
        {
            var p = new Process { StartInfo = new ProcessStartInfo(file, args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true, CreateNoWindow = true } };
            p.OutputDataReceived += (o, e) => { };
            p.ErrorDataReceived += (o, e) => { if (e.Data != null) Console.Error.WriteLine(e.Data); };
            p.Start(); p.BeginOutputReadLine(); p.BeginErrorReadLine();
            if (wait) p.WaitForExit();
            return p;
        }

        /// <summary>SQL authentication, host,port form.</summary>
        public string ConnectionString(string database = "viewMAX")
        {
            return "Data Source=127.0.0.1," + Port + ";Initial Catalog=" + database + ";User ID=sa;Password=x";
        }

        /// <summary>Runs a T-SQL script file batch by batch, split on lines that hold only "go" (any case).</summary>
        public void RunScript(string path, string database = "viewMAX")
        {
            using (var con = new SqlConnection(ConnectionString(database)))
            {
                con.Open();
                var batch = new StringBuilder();
                var lines = new System.Collections.Generic.List<string>(File.ReadAllLines(path)) { "go" };
                foreach (var line in lines)
                {
                    if (line.Trim().Equals("go", StringComparison.OrdinalIgnoreCase))
                    {
                        if (batch.ToString().Trim().Length > 0)
                            using (var cmd = new SqlCommand(batch.ToString(), con)) cmd.ExecuteNonQuery();
                        batch.Clear();
                    }
                    else batch.AppendLine(line);
                }
            }
        }

        /// <summary>Runs one T-SQL batch and gives the rows affected.</summary>
        public int Execute(string sql, string database = "viewMAX")
        {
            using (var con = new SqlConnection(ConnectionString(database)))
            using (var cmd = new SqlCommand(sql, con)) { con.Open(); return cmd.ExecuteNonQuery(); }
        }

        public void Dispose()
        {
            try { if (proc != null && !proc.HasExited) { proc.Kill(); proc.WaitForExit(5000); } } catch (InvalidOperationException) { }
            SqlConnection.ClearAllPools();
            try { if (DataDir != null) Directory.Delete(DataDir, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }
    }
}
