// Stand-in for the LC/tag label server (a vendor service that drives e-paper labels; not available here).
// It takes the image tasks that 003 (vmMoDi/LCTAG.vb) posts to http://localhost:8001/service/task, keeps each
// label's image as <folder>/<labelId>_<page>.png and answers with a transaction id, as the real service does.
// Start: mono LabelServer.exe [port=8001] [folder=./labels]
using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace LabelServer
{
    /// <summary>
    /// The constructor starts the listener and a background thread running Loop, which answers
    /// requests one at a time: Handle decodes each ImageTask entry's base64 Image into its file and
    /// returns the next transaction number, and any exception there becomes a 400 reply carrying
    /// the message.
    /// </summary>
    public sealed class Server : IDisposable
    {
        readonly HttpListener listener = new HttpListener();
        readonly string folder;
        int transaction;

        public Server(int port, string folder)
        {
            this.folder = Path.GetFullPath(folder);
            Directory.CreateDirectory(this.folder);
            listener.Prefixes.Add("http://localhost:" + port + "/service/");
            listener.Start();
            new Thread(Loop) { IsBackground = true }.Start();
        }

        void Loop()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); } catch (Exception) { return; }
                int status = 200; string reply;
                try { reply = Handle(ctx.Request); }
                catch (Exception e) { status = 400; reply = "<Error>" + e.Message + "</Error>"; }
                var bytes = Encoding.UTF8.GetBytes(reply);
                ctx.Response.StatusCode = status;
                ctx.Response.ContentType = "application/xml";
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
        }

        string Handle(HttpListenerRequest req)
        {
            if (req.HttpMethod != "POST" || !req.Url.AbsolutePath.EndsWith("/service/task")) throw new InvalidOperationException("unknown request " + req.Url.AbsolutePath);
            string body; using (var sr = new StreamReader(req.InputStream, Encoding.UTF8)) body = sr.ReadToEnd();
            var task = (IDictionary)new JavaScriptSerializer { MaxJsonLength = int.MaxValue }.DeserializeObject(body);
            int id = Interlocked.Increment(ref transaction);
            foreach (IDictionary image in (IEnumerable)task["ImageTask"])
                File.WriteAllBytes(Path.Combine(folder, image["@labelId"] + "_" + image["@page"] + ".png"), Convert.FromBase64String((string)image["Image"]));
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?><TaskAccepted><Transaction id=\"" + id + "\"/></TaskAccepted>";
        }

        public void Dispose() { listener.Close(); }

        static void Main(string[] args)
        {
            using (new Server(args.Length > 0 ? int.Parse(args[0]) : 8001, args.Length > 1 ? args[1] : "labels"))
            {
                Console.WriteLine("Label server stand-in on http://localhost:" + (args.Length > 0 ? args[0] : "8001") + "/service/task");
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
