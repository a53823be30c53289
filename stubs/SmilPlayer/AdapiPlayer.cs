// Stand-in for a SMIL media player's ADAPI 1.0 SOAP interface (adfotain players; devices, not available here), as
// 003 (AdapiWrapper.vb, vmSMIL/pushAdapi.vb) calls it on http://<player>/adapi-1.0/control/...: Session Login/Logout,
// ContentManager CreateObject (then an HTTP PUT of the content to the returned path), FindObject and RemoveResource,
// and MediaControl Play. Content is kept in <folder>/user-data/<name>; the last played URI in <folder>/play.txt.
// Calls other than Login need the session cookie that Login hands out.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;
using System.Threading;
using System.Xml;

namespace SmilPlayer
{
    /// <summary>
    /// The constructor starts the listener and a background thread running Loop, which handles one
    /// request at a time while holding the sessions lock: a PUT goes to Put, anything else is
    /// parsed as a SOAP call by Call and wrapped by Envelope, and any exception becomes a 500 SOAP
    /// fault. CreateObject maps a fresh numbered upload path to its destination in pending; Put
    /// then needs a known session cookie and that path, writes the body into user-data under the
    /// destination's file name and drops the entry, so each path takes one upload.
    /// </summary>
    public sealed class AdapiPlayer : IDisposable
    {
        readonly HttpListener listener = new HttpListener();
        readonly string folder;
        readonly HashSet<string> sessions = new HashSet<string>();
        readonly Dictionary<string, string> pending = new Dictionary<string, string>();   // put path -> destination URI
        int nextId;

        public AdapiPlayer(string address, int port, string folder)
        {
            this.folder = Path.GetFullPath(folder);
            Directory.CreateDirectory(Path.Combine(this.folder, "user-data"));
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            new Thread(Loop) { IsBackground = true }.Start();
        }

        void Loop()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); } catch (Exception) { return; }
                var req = ctx.Request; var res = ctx.Response;
                string reply; res.StatusCode = 200; res.ContentType = "text/xml; charset=utf-8";
                try
                {
                    lock (sessions)
                    {
                        if (req.HttpMethod == "PUT") { reply = Put(req); res.ContentType = "text/plain"; }
                        else reply = Envelope(Call(req, res));
                    }
                }
                catch (Exception e)
                {
                    res.StatusCode = 500;
                    reply = Envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + SecurityElement.Escape(e.Message) + "</faultstring></soap:Fault>");
                }
                var bytes = Encoding.UTF8.GetBytes(reply);
                res.OutputStream.Write(bytes, 0, bytes.Length);
                res.Close();
            }
        }

        static string Envelope(string body)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" + body + "</soap:Body></soap:Envelope>";
        }

        string Call(HttpListenerRequest req, HttpListenerResponse res)
        {
            var doc = new XmlDocument();
            doc.Load(req.InputStream);
            var call = (XmlElement)doc.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")[0].FirstChild;
            Func<string, string> arg = n => call.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == n).Select(e => e.InnerText).FirstOrDefault();
            string method = call.LocalName, ns = call.NamespaceURI, result = "";
            if (method == "Login")
            {
                string id = Guid.NewGuid().ToString("N");
                sessions.Add(id);
                res.AppendCookie(new Cookie("ADAPISESSION", id, "/"));
            }
            else
            {
                var cookie = req.Cookies["ADAPISESSION"];
                if (cookie == null || !sessions.Contains(cookie.Value)) throw new UnauthorizedAccessException("no session");
                switch (method)
                {
                    case "Logout": sessions.Remove(cookie.Value); break;
                    case "CreateObject":
                        string put = "/upload/" + (++nextId);
                        pending[put] = arg("destinationURI");
                        result = "<objectID>" + nextId + "</objectID><putPath>" + put + "</putPath>";
                        break;
                    case "FindObject":
                        result = "<report><date>" + DateTime.Now.ToString("s") + "</date><version>1.0</version><player id=\"display:0\"><contentDirectory><objectInfo>"
                            + string.Concat(Directory.GetFiles(Path.Combine(folder, "user-data")).Select(f => "<object id=\"" + Path.GetFileName(f) + "\" persistent=\"true\"><resourceURI>file:///user-data/" + SecurityElement.Escape(Path.GetFileName(f)) + "</resourceURI><state>COMPLETE</state><contentLength>" + new FileInfo(f).Length + "</contentLength></object>"))
                            + "</objectInfo></contentDirectory></player></report>";
                        break;
                    case "RemoveResource": File.Delete(Local(arg("resourceURI"))); break;
                    case "Play": File.WriteAllText(Path.Combine(folder, "play.txt"), arg("instanceID") + " " + arg("currentURI")); break;
                    default: throw new InvalidOperationException("unknown call " + method);
                }
            }
            return "<m:" + method + "Response xmlns:m=\"" + ns + "\">" + result + "</m:" + method + "Response>";
        }

        string Put(HttpListenerRequest req)
        {
            var cookie = req.Cookies["ADAPISESSION"];
            if (cookie == null || !sessions.Contains(cookie.Value)) throw new UnauthorizedAccessException("no session");
            string target;
            if (!pending.TryGetValue(req.Url.AbsolutePath, out target)) throw new InvalidOperationException("no object at " + req.Url.AbsolutePath);
            using (var fs = File.Create(Local(target))) req.InputStream.CopyTo(fs);
            pending.Remove(req.Url.AbsolutePath);
            return "200 OK";
        }

        string Local(string uri)
        {
            if (!uri.StartsWith("file:///user-data/")) throw new InvalidOperationException("not in user-data: " + uri);
            return Path.Combine(folder, "user-data", Path.GetFileName(uri));
        }

        public void Dispose() { listener.Close(); }
    }
}
