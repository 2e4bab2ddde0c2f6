// Stand-in for the MX02 web service (contract IInterfacesMachiningCenterToMx02, SOAP 1.1 over
// basic HTTP) that the machining center reports finished items, remnants and its running mode to.
// It listens on a loopback address, reads each request the generated client sends, keeps what it
// was told (items done per station, the last running mode per station) and answers with the
// operation's empty response, or with a SOAP fault when the request breaks the contract.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace Mx02Service
{
    /// <summary>One item of a ReportItemsOrRemnantsDone call.</summary>
    public sealed class ItemDone
    {
        public int? Station;
        public string BarBarCode;
        public string BarCode;
        public bool IsRemnant;
        public int LengthHundredthMM;
        public DateTime RealisationDate;
        public string Status;
    }

    /// <summary>One ReportRunningMode call.</summary>
    public sealed class RunningModeReport
    {
        public int? Station;
        public string RunningMode;
        public int? DefaultCode;
        public string DefaultLabel;
        public DateTime RunningModeDateTime;
    }

    public sealed class Mx02Server : IDisposable
    {
        const string Tempuri = "http://tempuri.org/";
        const string Contract = "IInterfacesMachiningCenterToMx02";
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Tns = Tempuri;

        readonly HttpListener listener = new HttpListener();
        readonly object sync = new object();
        readonly List<ItemDone> items = new List<ItemDone>();
        readonly Dictionary<int, RunningModeReport> modes = new Dictionary<int, RunningModeReport>();
        readonly List<RunningModeReport> modeReports = new List<RunningModeReport>();

        /// <summary>The address to configure as the endpoint, e.g. http://127.0.0.1:50123/Mx02/.</summary>
        public string Address { get; }

        /// <summary>Starts listening on a free loopback port (port 0) or on the given one.</summary>
        public Mx02Server(int port = 0)
        {
            if (port == 0)
            {
                var probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                port = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
            }
            Address = "http://127.0.0.1:" + port + "/Mx02/";
            listener.Prefixes.Add(Address);
            listener.Start();
            new Thread(Serve) { IsBackground = true, Name = "Mx02Service" }.Start();
        }

        public ItemDone[] ItemsDone { get { lock (sync) return items.ToArray(); } }
        public RunningModeReport[] RunningModeReports { get { lock (sync) return modeReports.ToArray(); } }

        /// <summary>The running mode last reported by a station, or null.</summary>
        public RunningModeReport RunningModeOf(int station)
        {
            lock (sync) return modes.TryGetValue(station, out var r) ? r : null;
        }

        void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); }
                catch { return; }
                try { Answer(ctx); }
                catch { try { ctx.Response.Abort(); } catch { } }
            }
        }

        void Answer(HttpListenerContext ctx)
        {
            string body;
            using (var r = new StreamReader(ctx.Request.InputStream, Encoding.UTF8)) body = r.ReadToEnd();
            string action = (ctx.Request.Headers["SOAPAction"] ?? "").Trim('"');
            string op = action.StartsWith(Tempuri + Contract + "/") ? action.Substring((Tempuri + Contract + "/").Length) : "";
            string reply;
            int status = 200;
            try
            {
                XElement request = XDocument.Parse(body).Root.Element(Soap + "Body").Element(Tns + op)
                                   ?? throw new InvalidDataException("no " + op + " element in the body");
                XElement data = request.Elements().FirstOrDefault(e => e.Name.LocalName == "request");
                switch (op)
                {
                    case "ReportItemsOrRemnantsDone": ItemsOrRemnantsDone(data); break;
                    case "ReportRunningMode": RunningMode(data); break;
                    default: throw new InvalidDataException("unknown action " + action);
                }
                reply = Envelope(new XElement(Tns + (op + "Response")));
            }
            catch (Exception ex)
            {
                status = 500;
                reply = Envelope(new XElement(Soap + "Fault", new XElement("faultcode", "s:Client"), new XElement("faultstring", ex.Message)));
            }
            byte[] bytes = Encoding.UTF8.GetBytes(reply);
            ctx.Response.StatusCode = status;
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            ctx.Response.ContentLength64 = bytes.Length;
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
            ctx.Response.OutputStream.Close();
        }

        static string Envelope(XElement content)
        {
            return new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "s", Soap.NamespaceName),
                                              new XElement(Soap + "Body", content))).ToString(SaveOptions.DisableFormatting);
        }

        static XElement Child(XElement e, string name)
        {
            return e?.Elements().FirstOrDefault(c => c.Name.LocalName == name);
        }

        static bool IsNil(XElement e)
        {
            return e == null || e.Attributes().Any(a => a.Name.LocalName == "nil" && a.Value == "true");
        }

        static int? Int(XElement e) { return IsNil(e) ? (int?)null : int.Parse(e.Value); }

        static DateTime Date(XElement e) { return IsNil(e) ? DateTime.MinValue : System.Xml.XmlConvert.ToDateTime(e.Value, System.Xml.XmlDateTimeSerializationMode.RoundtripKind); }

        void ItemsOrRemnantsDone(XElement data)
        {
            if (data == null) throw new InvalidDataException("request missing");
            int? station = Int(Child(data, "Station"));
            var got = new List<ItemDone>();
            foreach (XElement it in Child(data, "Items")?.Elements() ?? Enumerable.Empty<XElement>())
            {
                string statusText = Child(it, "Status")?.Value;
                if (statusText != "OK" && statusText != "NOK") throw new InvalidDataException("invalid Status '" + statusText + "'");
                got.Add(new ItemDone
                {
                    Station = station,
                    BarBarCode = IsNil(Child(it, "BarBarCode")) ? null : Child(it, "BarBarCode").Value,
                    BarCode = IsNil(Child(it, "BarCode")) ? null : Child(it, "BarCode").Value,
                    IsRemnant = Child(it, "IsRemnant")?.Value == "true",
                    LengthHundredthMM = Int(Child(it, "LengthHundredthMM")) ?? 0,
                    RealisationDate = Date(Child(it, "RealisationDate")),
                    Status = statusText
                });
            }
            lock (sync) items.AddRange(got);
        }

        void RunningMode(XElement data)
        {
            if (data == null) throw new InvalidDataException("request missing");
            string mode = Child(data, "RunningMode")?.Value;
            if (mode != "Stop" && mode != "Rest" && mode != "Automatic") throw new InvalidDataException("invalid RunningMode '" + mode + "'");
            var r = new RunningModeReport
            {
                Station = Int(Child(data, "Station")),
                RunningMode = mode,
                DefaultCode = Int(Child(data, "DefaultCode")),
                DefaultLabel = IsNil(Child(data, "DefaultLabel")) ? null : Child(data, "DefaultLabel").Value,
                RunningModeDateTime = Date(Child(data, "RunningModeDateTime"))
            };
            lock (sync)
            {
                modeReports.Add(r);
                if (r.Station.HasValue) modes[r.Station.Value] = r;
            }
        }

        public void Dispose()
        {
            try { listener.Stop(); listener.Close(); } catch { }
        }
    }
}
