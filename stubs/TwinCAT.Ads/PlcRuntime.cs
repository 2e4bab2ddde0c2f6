// Stand-in for the TwinCAT.Ads library: the PLC and ADS router themselves, kept in memory in this
// process. Each ADS device (net id + port) has its own memory (bytes per index group), its symbols
// (read from a .tpy file: at start the one that the working folder's setting PLC-TpyFile names;
// a name it lacks is symbol-not-found on read and write; "Name[i]" is an item of an array symbol),
// variable handles, its state and the change notifications clients registered on it. All clients in
// the process share it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;

namespace TwinCAT.Ads
{
    internal sealed class PlcSymbol
    {
        public string Name;
        public string TypeName;
        public string Comment;
        public AdsDatatypeId DataTypeId;
        public int Size;
        public long IndexGroup;
        public long IndexOffset;
        public Type ManagedType;
    }

    internal sealed class PlcNotification
    {
        public int Handle;
        public TcAdsClient Client;
        public long IndexGroup;
        public long IndexOffset;
        public int Length;
        public Type Type;
        public int[] Args;
        public object UserData;
        public AdsStream Stream;
        public int StreamOffset;
        public int CycleTime;
        public byte[] Last;
        public System.Threading.Timer Start;
    }

    /// <summary>
    /// One ADS device (a PLC runtime, the NC, the system service) of the in-memory router. The PLC's
    /// memory groups (flags %M 0x4020, data 0x4040, inputs 0xF020, outputs 0xF030, and every group a
    /// symbol lies in) are byte memory; in any other group (NC axis and channel parameters ...) each
    /// index offset is a value of its own.
    /// </summary>
    internal sealed class PlcDevice
    {
        /// <summary>Index group of the PLC's variable memory.</summary>
        internal const long SymbolArea = 0x4040;

        internal readonly object Sync = new object();
        internal readonly string Key;
        internal readonly int Port;
        private readonly Dictionary<long, byte[]> memory = new Dictionary<long, byte[]>();
        private readonly Dictionary<KeyValuePair<long, long>, byte[]> cells = new Dictionary<KeyValuePair<long, long>, byte[]>();
        private readonly HashSet<long> byteGroups = new HashSet<long> { 0x4020, 0x4021, SymbolArea, 0x4041, 0xF020, 0xF021, 0xF030, 0xF031 };
        private readonly Dictionary<string, PlcSymbol> symbols = new Dictionary<string, PlcSymbol>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<int, string> handles = new Dictionary<int, string>();
        private readonly List<PlcNotification> notifications = new List<PlcNotification>();
        internal AdsState State = AdsState.Run;
        internal short DeviceState;

        internal PlcDevice(string key, int port)
        {
            Key = key;
            Port = port;
        }

        internal PlcSymbol Find(string name)
        {
            PlcSymbol s;
            lock (Sync) return name != null && symbols.TryGetValue(name.Trim(), out s) ? s : Element(name);
        }

        /// <summary>An item "Name[i]" of a one-dimensional array symbol, as the PLC resolves it; null when there is none.</summary>
        private PlcSymbol Element(string name)
        {
            if (name == null || !name.Trim().EndsWith("]")) return null;
            name = name.Trim();
            int open = name.LastIndexOf('[');
            PlcSymbol a;
            int i;
            if (open <= 0 || !symbols.TryGetValue(name.Substring(0, open), out a) || !int.TryParse(name.Substring(open + 1, name.Length - open - 2), out i)) return null;
            System.Text.RegularExpressions.Match m = PlcRuntime.ArrayType.Match(a.TypeName);
            if (!m.Success) return null;
            int lo = int.Parse(m.Groups[1].Value), hi = int.Parse(m.Groups[2].Value);
            if (i < lo || i > hi) return null;
            int size = a.Size / (hi - lo + 1);
            string type = m.Groups[3].Value.Trim();
            AdsDatatypeId id; Type managed;
            PlcMarshal.FromPlcType(type, size, out id, out managed);
            return new PlcSymbol { Name = name, TypeName = type, DataTypeId = id, Size = size, ManagedType = managed, IndexGroup = a.IndexGroup, IndexOffset = a.IndexOffset + (long)(i - lo) * size, Comment = a.Comment };
        }

        internal List<PlcSymbol> AllSymbols()
        {
            lock (Sync) return symbols.Values.OrderBy(s => s.IndexGroup).ThenBy(s => s.IndexOffset).ToList();
        }

        internal PlcSymbol Declare(string name, string typeName, AdsDatatypeId id, int size, Type managed, long ig, long io, string comment)
        {
            lock (Sync)
            {
                PlcSymbol s = Find(name);
                if (s != null) return s;
                byteGroups.Add(ig);
                s = new PlcSymbol { Name = name.Trim(), TypeName = typeName, DataTypeId = id, Size = size, ManagedType = managed, IndexGroup = ig, IndexOffset = io, Comment = comment };
                symbols[s.Name] = s;
                return s;
            }
        }

        internal int CreateHandle(string name)
        {
            lock (Sync)
            {
                int h = PlcRuntime.NextHandle();
                handles[h] = name.Trim();
                return h;
            }
        }

        internal string HandleName(int handle)
        {
            string name;
            lock (Sync)
                if (!handles.TryGetValue(handle, out name))
                    throw new AdsErrorException(AdsErrorCode.DeviceSymbolNotFound, "Invalid variable handle " + handle);
            return name;
        }

        internal void DeleteHandle(int handle)
        {
            lock (Sync)
                if (!handles.Remove(handle))
                    throw new AdsErrorException(AdsErrorCode.DeviceSymbolNotFound, "Invalid variable handle " + handle);
        }

        /// <summary>Where a handle-addressed (0xF005) request really lands.</summary>
        internal void Resolve(ref long ig, ref long io)
        {
            if (ig == (long)AdsReservedIndexGroups.SymbolValueByHandle)
            {
                string name = HandleName((int)io);
                PlcSymbol s = Find(name);
                if (s == null) throw new AdsErrorException(AdsErrorCode.DeviceSymbolNotFound, "Symbol not found: " + name);
                ig = s.IndexGroup;
                io = s.IndexOffset;
            }
        }

        internal byte[] Read(long ig, long io, int length)
        {
            Resolve(ref ig, ref io);
            byte[] result = new byte[length];
            lock (Sync)
            {
                byte[] area;
                if (!byteGroups.Contains(ig))
                {
                    if (cells.TryGetValue(new KeyValuePair<long, long>(ig, io), out area))
                        Array.Copy(area, result, Math.Min(length, area.Length));
                }
                else if (memory.TryGetValue(ig, out area) && io < area.Length)
                    Array.Copy(area, io, result, 0, Math.Min(length, area.Length - io));
            }
            return result;
        }

        internal void Write(long ig, long io, byte[] data, int offset, int length)
        {
            Resolve(ref ig, ref io);
            List<KeyValuePair<PlcNotification, byte[]>> changed = new List<KeyValuePair<PlcNotification, byte[]>>();
            lock (Sync)
            {
                byte[] area;
                bool isByteGroup = byteGroups.Contains(ig);
                KeyValuePair<long, long> cell = new KeyValuePair<long, long>(ig, isByteGroup ? 0 : io);
                long start = isByteGroup ? io : 0;
                if (!(isByteGroup ? memory.TryGetValue(ig, out area) : cells.TryGetValue(cell, out area))) area = new byte[0];
                if (area.Length < start + length)
                {
                    Array.Resize(ref area, (int)Math.Max(start + length, isByteGroup ? area.Length * 2 : 0));
                }
                if (isByteGroup) memory[ig] = area; else cells[cell] = area;
                Array.Copy(data, offset, area, start, length);
                foreach (PlcNotification n in notifications)
                {
                    if (n.Last == null || n.IndexGroup != ig) continue;
                    if (isByteGroup ? n.IndexOffset >= io + length || n.IndexOffset + n.Length <= io : n.IndexOffset != io) continue;
                    byte[] now = Read(n.IndexGroup, n.IndexOffset, n.Length);
                    if (now.SequenceEqual(n.Last)) continue;
                    n.Last = now;
                    changed.Add(new KeyValuePair<PlcNotification, byte[]>(n, now));
                }
            }
            foreach (var c in changed) c.Key.Client.Notify(c.Key, c.Value);
        }

        /// <summary>The first notification (the value at that time) follows one cycle after registration.</summary>
        internal void AddNotification(PlcNotification n)
        {
            lock (Sync) notifications.Add(n);
            n.Start = new System.Threading.Timer(_ => FirstNotification(n), null, Math.Min(Math.Max(n.CycleTime, 10), 200), System.Threading.Timeout.Infinite);
        }

        private void FirstNotification(PlcNotification n)
        {
            byte[] now;
            lock (Sync)
            {
                if (!notifications.Contains(n)) return;
                now = Read(n.IndexGroup, n.IndexOffset, n.Length);
                n.Last = now;
            }
            n.Client.Notify(n, now);
        }

        internal bool RemoveNotification(TcAdsClient client, int handle)
        {
            lock (Sync) return notifications.RemoveAll(n => n.Client == client && n.Handle == handle) > 0;
        }

        internal void RemoveClient(TcAdsClient client)
        {
            lock (Sync) notifications.RemoveAll(n => n.Client == client);
        }
    }

    /// <summary>
    /// The in-memory ADS router of this process and the devices behind it. The devices are found by
    /// AMS net id and port; the local net id, "" and 0.0.0.0.0.0 are the same machine.
    /// </summary>
    public static class PlcRuntime
    {
        private static readonly object sync = new object();
        private static readonly Dictionary<string, PlcDevice> devices = new Dictionary<string, PlcDevice>();
        private static readonly List<TcAdsClient> clients = new List<TcAdsClient>();
        private static int lastHandle;
        private static volatile bool booted;
        private static AmsRouterState routerState = AmsRouterState.Start;

        public static string LocalNetId { get { return AmsNetId.Local.ToString(); } }

        public static AmsRouterState RouterState { get { return routerState; } }

        internal static int NextHandle()
        {
            return System.Threading.Interlocked.Increment(ref lastHandle);
        }

        internal static string NetKey(string netId)
        {
            AmsNetId id;
            if (string.IsNullOrWhiteSpace(netId) || !AmsNetId.TryParse(netId, out id) || id.IsLocal) return LocalNetId;
            return id.ToString();
        }

        internal static PlcDevice Device(string netId, int port)
        {
            Boot();
            string key = NetKey(netId) + ":" + port;
            lock (sync)
            {
                PlcDevice d;
                if (!devices.TryGetValue(key, out d))
                {
                    d = new PlcDevice(key, port);
                    devices[key] = d;
                }
                return d;
            }
        }

        /// <summary>
        /// The PLC's program as the runtime starts with it, once per process: the symbols of the .tpy that the
        /// project setting PLC-TpyFile of the working folder (System\ProjectSettings.xse) names, on the port
        /// of its RoutingInfo (851 when it names none). Without the setting or the file the PLC starts empty.
        /// </summary>
        private static void Boot()
        {
            if (booted) return;
            lock (sync)
            {
                if (booted) return;
                booted = true;
            }
            try
            {
                XmlDocument settings = new XmlDocument();
                settings.Load(System.IO.Path.Combine("System", "ProjectSettings.xse"));
                string tpy = Text(settings.DocumentElement, "ProjectSettings[Setting='PLC-TpyFile']/Value").Replace('\\', '/');
                XmlDocument doc = new XmlDocument();
                doc.Load(tpy);
                long port = Number(Text(doc.DocumentElement, "RoutingInfo/AdsInfo/Port"));
                LoadTpy(tpy, "", port > 0 ? (int)port : 851);
            }
            catch (Exception)
            {
            }
        }

        internal static void Register(TcAdsClient client)
        {
            lock (sync) if (!clients.Contains(client)) clients.Add(client);
        }

        internal static void Unregister(TcAdsClient client)
        {
            lock (sync) clients.Remove(client);
            List<PlcDevice> all;
            lock (sync) all = devices.Values.ToList();
            foreach (PlcDevice d in all) d.RemoveClient(client);
        }

        private static List<TcAdsClient> Clients()
        {
            lock (sync) return clients.ToList();
        }

        /// <summary>Puts a device (a PLC runtime) into another ADS state; its clients get AdsStateChanged.</summary>
        public static void SetState(string netId, int port, AdsState state)
        {
            PlcDevice d = Device(netId, port);
            lock (d.Sync)
            {
                if (d.State == state) return;
                d.State = state;
            }
            foreach (TcAdsClient c in Clients()) c.DeviceStateChanged(d);
        }

        /// <summary>Starts or stops the router; every client gets AmsRouterNotification.</summary>
        public static void SetRouterState(AmsRouterState state)
        {
            if (routerState == state) return;
            routerState = state;
            foreach (TcAdsClient c in Clients()) c.RouterStateChanged(state);
        }

        /// <summary>Forgets all devices, their memory and symbols (router and states back to running).</summary>
        public static void Reset()
        {
            lock (sync) devices.Clear();
            routerState = AmsRouterState.Start;
        }

        /// <summary>A PLC array type "ARRAY [lo..hi] OF element".</summary>
        internal static readonly System.Text.RegularExpressions.Regex ArrayType = new System.Text.RegularExpressions.Regex(@"^\s*ARRAY\s*\[\s*(-?\d+)\s*\.\.\s*(-?\d+)\s*\]\s*OF\s+(.+)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

        /// <summary>
        /// Declares the symbols of a TwinCAT 2 symbol file (.tpy) on the PLC at net id and port,
        /// with their index group, offset, size and type as the file gives them; members of
        /// structures declared in the file's data types become symbols "Name.Member" too, the items
        /// of an array of such structures "Name[i]" with their members.
        /// Returns the number of symbols declared.
        /// </summary>
        public static int LoadTpy(string tpyFile, string netId, int port)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(tpyFile);
            Dictionary<string, XmlNode> types = new Dictionary<string, XmlNode>(StringComparer.OrdinalIgnoreCase);
            foreach (XmlNode dt in doc.SelectNodes("//DataTypes/DataType"))
            {
                string n = Text(dt, "Name");
                if (n != "" && !types.ContainsKey(n)) types[n] = dt;
            }
            PlcDevice device = Device(netId, port);
            int count = 0;
            foreach (XmlNode s in doc.SelectNodes("//Symbols/Symbol"))
            {
                string name = Text(s, "Name");
                if (name == "") continue;
                long ig = Number(Text(s, "IGroup"));
                long io = Number(Text(s, "IOffset"));
                int bits = (int)Number(Text(s, "BitSize"));
                count += DeclareTpy(device, types, name, Text(s, "Type"), Text(s, "Comment"), ig, io, Math.Max(1, bits / 8), 0);
            }
            foreach (TcAdsClient c in Clients()) c.SymbolsChanged(device);
            return count;
        }

        private static int DeclareTpy(PlcDevice device, Dictionary<string, XmlNode> types, string name, string type, string comment, long ig, long io, int size, int depth)
        {
            AdsDatatypeId id; Type managed;
            PlcMarshal.FromPlcType(type, size, out id, out managed);
            device.Declare(name, type, id, size, managed, ig, io, comment);
            int count = 1;
            XmlNode dt;
            if (depth < 8 && types.TryGetValue(type.Trim(), out dt))
                foreach (XmlNode sub in dt.SelectNodes("SubItem"))
                {
                    long offs = Number(Text(sub, "BitOffs")) / 8;
                    int subSize = Math.Max(1, (int)Number(Text(sub, "BitSize")) / 8);
                    count += DeclareTpy(device, types, name + "." + Text(sub, "Name"), Text(sub, "Type"), Text(sub, "Comment"), ig, io + offs, subSize, depth + 1);
                }
            // the items of an array of structures are symbols "Name[i]" with their members
            System.Text.RegularExpressions.Match m = ArrayType.Match(type);
            if (depth < 8 && m.Success && types.ContainsKey(m.Groups[3].Value.Trim()))
            {
                int lo = int.Parse(m.Groups[1].Value), n = int.Parse(m.Groups[2].Value) - lo + 1;
                for (int i = 0; i < n; i++)
                    count += DeclareTpy(device, types, name + "[" + (lo + i) + "]", m.Groups[3].Value.Trim(), comment, ig, io + (long)i * (size / n), size / n, depth + 1);
            }
            return count;
        }

        private static string Text(XmlNode node, string child)
        {
            XmlNode c = node.SelectSingleNode(child);
            return c == null ? "" : c.InnerText.Trim();
        }

        private static long Number(string text)
        {
            long v;
            if (text.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
                return long.TryParse(text.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out v) ? v : 0;
            return long.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out v) ? v : 0;
        }
    }
}
