// Stand-in for a SMIL media player's REST API (IAdea-type players; devices, not available here), as 003
// (vmSMIL/pushRest.vb) calls it on http://<player>:8080/v2/: oauth2/token, files/new (multipart upload),
// files/find, files/delete and app/exec. Uploaded files are kept in <folder>/user-data/<name>; the last
// app/exec request is kept in <folder>/app-exec.json.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;

namespace SmilPlayer
{
    public sealed class RestPlayer : IDisposable
    {
        readonly HttpListener listener = new HttpListener();
        readonly string folder;
        readonly string token = Guid.NewGuid().ToString("N");
        readonly List<string[]> files = new List<string[]>();   // id, etag, downloadPath, fileSize, mimeType
        int nextId;

        public RestPlayer(string address, int port, string folder)
        {
            this.folder = Path.GetFullPath(folder);
            Directory.CreateDirectory(Path.Combine(this.folder, "user-data"));
            listener.Prefixes.Add("http://" + address + ":" + port + "/v2/");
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
                catch (UnauthorizedAccessException) { status = 401; reply = "{\"error\":\"invalid_token\"}"; }
                catch (Exception e) { status = 400; reply = "{\"error\":\"" + e.Message.Replace("\"", "'") + "\"}"; }
                var bytes = Encoding.UTF8.GetBytes(reply);
                ctx.Response.StatusCode = status;
                ctx.Response.ContentType = "application/json";
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
        }

        string Handle(HttpListenerRequest req)
        {
            byte[] body; using (var ms = new MemoryStream()) { req.InputStream.CopyTo(ms); body = ms.ToArray(); }
            string path = req.Url.AbsolutePath;
            if (path == "/v2/oauth2/token")
            {
                var form = Form(body);
                // Only grant_type and the presence of a username are checked, so any password, or
                // none, gets the same token. That token never expires despite expires_in, whereas
                // an OAuth 2.0 password grant validates the credentials before issuing one.
                if (form["grant_type"] != "password" || !form.ContainsKey("username")) throw new InvalidOperationException("bad token request");
                return "{\"access_token\":\"" + token + "\",\"token_type\":\"bearer\",\"expires_in\":3600}";
            }
            // The token is read only from the access_token query parameter, so a bearer token sent
            // in an Authorization header, as RFC 6750 also allows, is refused here with 401.
            if (req.QueryString["access_token"] != token) throw new UnauthorizedAccessException();
            lock (files)
            {
                switch (path)
                {
                    case "/v2/files/new": return NewFile(req.ContentType, body);
                    case "/v2/files/find":
                        return "{\"items\":[" + string.Join(",", files.Select(f => "{\"id\":\"" + f[0] + "\",\"etag\":\"" + f[1] + "\",\"downloadPath\":\"" + f[2] + "\",\"fileSize\":" + f[3] + ",\"mimeType\":\"" + f[4] + "\",\"completed\":true}")) + "]}";
                    case "/v2/files/delete":
                        var id = Form(body)["id"];
                        var file = files.First(f => f[0] == id);
                        files.Remove(file);
                        File.Delete(Local(file[2]));
                        return "{}";
                    case "/v2/app/exec":
                        File.WriteAllBytes(Path.Combine(folder, "app-exec.json"), body);
                        return "{}";
                }
            }
            throw new InvalidOperationException("unknown request " + path);
        }

        string NewFile(string contentType, byte[] body)
        {
            string boundary = contentType.Substring(contentType.IndexOf("boundary=") + 9).Trim();
            var fields = new Dictionary<string, string>(); byte[] data = null;
            byte[] mark = Encoding.ASCII.GetBytes("\r\n--" + boundary);
            int pos = IndexOf(body, Encoding.ASCII.GetBytes("--" + boundary), 0);
            while (pos >= 0)
            {
                int start = pos + (pos == 0 ? mark.Length - 2 : mark.Length);
                if (body[start] == '-') break;
                int head = IndexOf(body, Encoding.ASCII.GetBytes("\r\n\r\n"), start) + 4;
                int end = IndexOf(body, mark, head);
                string headers = Encoding.UTF8.GetString(body, start, head - start);
                string name = headers.Substring(headers.IndexOf("name=\"") + 6); name = name.Substring(0, name.IndexOf('"'));
                if (name == "data") { data = new byte[end - head]; Buffer.BlockCopy(body, head, data, 0, data.Length); }
                else fields[name] = Encoding.UTF8.GetString(body, head, end - head);
                pos = end;
            }
            if (data == null || data.Length.ToString() != fields["fileSize"]) throw new InvalidOperationException("incomplete upload");
            string downloadPath = fields["downloadPath"];
            files.RemoveAll(f => f[2] == downloadPath);
            var entry = new[] { (++nextId).ToString(), fields["etag"], downloadPath, fields["fileSize"], fields["mimeType"].Split(';')[0] };
            files.Add(entry);
            File.WriteAllBytes(Local(downloadPath), data);
            return "{\"id\":\"" + entry[0] + "\",\"downloadPath\":\"" + downloadPath + "\"}";
        }

        string Local(string downloadPath) { return Path.Combine(folder, "user-data", Path.GetFileName(downloadPath)); }

        static Dictionary<string, string> Form(byte[] body)
        {
            return Encoding.UTF8.GetString(body).Split('&').Where(p => p.Contains("=")).ToDictionary(p => p.Split('=')[0], p => WebUtility.UrlDecode(p.Substring(p.IndexOf('=') + 1)));
        }

        static int IndexOf(byte[] hay, byte[] needle, int from)
        {
            for (int i = from; i <= hay.Length - needle.Length; i++)
            {
                int j = 0; while (j < needle.Length && hay[i + j] == needle[j]) j++;
                if (j == needle.Length) return i;
            }
            return -1;
        }

        public void Dispose() { listener.Close(); }
    }
}
