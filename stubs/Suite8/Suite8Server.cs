// Stand-in for the Micros-Fidelio Suite8 CCM XML interface that 006 lorveTix (frmMain.RunV8Interface)
// posts its request.xml to. The hotel system is not rebuilt: each POST is answered with the rows of a
// data file whose event dates overlap the requested dates (the fromdate/todate attributes, dd.MM.yyyy).
// The data file is text: the first line names the fields (eventid;eventname;eventstartdate;...), each
// further line is one event, separated by ';', dates as yyyy-MM-dd. The answer holds one
// <row> per event with a <field name="..."> element per column, as the Suite8 reader of 006 expects.
// Start: Suite8Stub <listen prefix, e.g. http://localhost:8088/ccm/> <data file>
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;
using System.Threading;
using System.Xml;

namespace Suite8Stub
{
    public class Suite8Server
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly string dataFile;

        public Suite8Server(string prefix, string dataFile)
        {
            listener.Prefixes.Add(prefix);
            this.dataFile = dataFile;
        }

        public void Start()
        {
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        public void Stop() { listener.Close(); }

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); } catch (Exception) { return; }
                int status = 200;
                string answer;
                try
                {
                    using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                        answer = Answer(reader.ReadToEnd(), dataFile);
                }
                catch (Exception ex) { status = 400; answer = "<error>" + SecurityElement.Escape(ex.Message) + "</error>"; }
                byte[] body = Encoding.UTF8.GetBytes(answer);
                context.Response.StatusCode = status;
                context.Response.ContentType = "text/xml; charset=utf-8";
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
            }
        }

        /// <summary>The answer to one request: the rows of the data file that overlap its date range.</summary>
        public static string Answer(string request, string dataFile)
        {
            var doc = new XmlDocument();
            doc.LoadXml(request);
            var range = doc.SelectSingleNode("//*[@fromdate and @todate]");
            if (range == null) throw new ArgumentException("The request names no fromdate and todate.");
            DateTime from = DateTime.ParseExact(range.Attributes["fromdate"].Value, "dd.MM.yyyy", CultureInfo.InvariantCulture);
            DateTime to = DateTime.ParseExact(range.Attributes["todate"].Value, "dd.MM.yyyy", CultureInfo.InvariantCulture);

            string[] lines = File.ReadAllLines(dataFile, Encoding.UTF8).Where(l => l.Trim() != "").ToArray();
            string[] names = lines[0].Split(';').Select(n => n.Trim().ToLowerInvariant()).ToArray();
            int start = Array.IndexOf(names, "eventstartdate"), end = Array.IndexOf(names, "eventenddate");
            var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<rows>\n");
            foreach (string line in lines.Skip(1))
            {
                string[] values = line.Split(';');
                if (DateTime.Parse(values[start], CultureInfo.InvariantCulture) > to || DateTime.Parse(values[end], CultureInfo.InvariantCulture) < from) continue;
                sb.Append("  <row>");
                for (int i = 0; i < names.Length && i < values.Length; i++)
                    sb.Append("<field name=\"" + names[i] + "\">" + SecurityElement.Escape(values[i].Trim()) + "</field>");
                sb.Append("</row>\n");
            }
            return sb.Append("</rows>\n").ToString();
        }

        public static void Main(string[] args)
        {
            if (args.Length != 2) { Console.WriteLine("Suite8Stub <listen prefix, e.g. http://localhost:8088/ccm/> <data file>"); return; }
            new Suite8Server(args[0], args[1]).Start();
            Console.WriteLine("Suite8 stand-in listening on " + args[0] + ", rows from " + args[1]);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
