// Stand-in for the TwinCAT XML data server (COM class TCXMLDATASRVLib.TcXmlDataSrv): writes the
// values of an XML document into PLC symbols and writes PLC symbols out as XML, on the in-memory
// PLC of the TwinCAT.Ads stand-in. A symbol the PLC lacks is ADS's symbol-not-found, both ways.
//
// Mapping: the element the XPath selects stands for the symbol; its child elements are the
// symbol's members ("Sym.Member"), repeated elements (or one element of an array symbol) are array
// items ("Sym.Arr[0]", "[1]" ...) or the items of an array symbol. Without a symbol name the path
// below the document element names the symbols: "Global." stands for a global variable (".Var"),
// any other first element for a program ("MAIN.Var"), as in "/dataentry/Global./Daten/Struct" =
// ".Daten.Struct".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml;
using TwinCAT.Ads;

namespace TCXMLDATASRVLib
{
    /// <summary>The ProgId is the one the TwinCAT setup registers, so CreateObject("TcXmlDataSrv.TcXmlDataSrv") finds this class.</summary>
    [ComVisible(true), ProgId("TcXmlDataSrv.TcXmlDataSrv")]
    public class TcXmlDataSrv : IDisposable
    {
        private const string GlobalElement = "Global.";
        private const string DefaultRoot = "dataentry";

        /// <summary>Members are matched by name, whatever their order in the document.</summary>
        public bool IgnoreOrder { get; set; }

        public void Dispose()
        {
        }

        /// <summary>Writes the values of the XML (at sXPath) into the symbol sSymName and its members.</summary>
        public void WriteXmlToSymbol(string adsNetId, int adsPort, string sSymName, string sXml, string sXPath)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXml);
            XmlElement node = string.IsNullOrEmpty(sXPath) ? doc.DocumentElement : doc.SelectSingleNode(sXPath) as XmlElement;
            if (node == null) throw new ArgumentException("XPath " + sXPath + " selects no element of the document");
            using (TcAdsClient client = Connect(adsNetId, adsPort))
            {
                if (string.IsNullOrEmpty(sSymName))
                {
                    foreach (XmlElement child in Elements(node))
                        WriteElement(client, ProgramPrefix(child.Name), child);
                }
                else
                    WriteElement(client, sSymName, node);
            }
        }

        /// <summary>The symbol sSymName as XML, placed at sXPath (default: the document element "dataentry"); a symbol the PLC lacks is an ADS error.</summary>
        public string WriteSymbolToXml(string adsNetId, int adsPort, string sSymName, string sXPath)
        {
            XmlDocument doc = new XmlDocument();
            Fill(doc, adsNetId, adsPort, sSymName, sXPath, true);
            return doc.OuterXml;
        }

        /// <summary>
        /// Writes the symbol's values into the XML file at sXPath: elements already there get the
        /// current values, missing ones are added when bAddMissing is set. A missing file is made.
        /// </summary>
        public void WriteSymbolToXmlFile(string adsNetId, int adsPort, string sSymName, string fileName, string sXPath, bool bAddMissing)
        {
            XmlDocument doc = new XmlDocument();
            bool exists = File.Exists(fileName);
            if (exists) doc.Load(fileName);
            Fill(doc, adsNetId, adsPort, sSymName, sXPath, bAddMissing || !exists);
            doc.Save(fileName);
        }

        private static TcAdsClient Connect(string netId, int port)
        {
            TcAdsClient client = new TcAdsClient();
            client.Connect(netId, port);
            return client;
        }

        private static IEnumerable<XmlElement> Elements(XmlNode node)
        {
            return node.ChildNodes.OfType<XmlElement>();
        }

        private static string ProgramPrefix(string element)
        {
            return element == GlobalElement ? "." : element;
        }

        #region XML -> PLC
        private void WriteElement(TcAdsClient client, string name, XmlElement element)
        {
            List<XmlElement> children = Elements(element).ToList();
            ITcAdsSymbol symbol = client.ReadSymbolInfo(name);
            if (children.Count == 0)
            {
                WriteValue(client, name, symbol, element.InnerText);
                return;
            }
            // repeated elements of one name are the items of an array symbol or of "Name[i]" symbols
            foreach (IGrouping<string, XmlElement> group in children.GroupBy(c => c.Name))
            {
                string member = name.EndsWith(".") ? name + group.Key : name + "." + group.Key;
                List<XmlElement> items = group.ToList();
                ITcAdsSymbol memberSymbol = client.ReadSymbolInfo(member);
                if (items.Count > 1 && memberSymbol != null && memberSymbol.Type.StartsWith("ARRAY", StringComparison.OrdinalIgnoreCase) && items.All(i => !Elements(i).Any()))
                {
                    WriteArray(client, memberSymbol, items.Select(i => i.InnerText).ToList());
                    continue;
                }
                if (items.Count == 1 && (memberSymbol == null || !memberSymbol.Type.StartsWith("ARRAY", StringComparison.OrdinalIgnoreCase)))
                {
                    WriteElement(client, member, items[0]);
                    continue;
                }
                for (int i = 0; i < items.Count; i++)
                    WriteElement(client, member + "[" + i + "]", items[i]);
            }
        }

        private static void WriteValue(TcAdsClient client, string name, ITcAdsSymbol symbol, string text)
        {
            if (symbol == null) throw new AdsErrorException(AdsErrorCode.DeviceSymbolNotFound, "Symbol not found: " + name);
            Type type = ((ITcAdsSymbol5)symbol).DataType.ManagedType;
            if (type != null && type.IsArray)
            {
                WriteArray(client, symbol, new List<string> { text });
                return;
            }
            client.WriteSymbol(symbol, Parse(text, type ?? typeof(string)));
        }

        private static void WriteArray(TcAdsClient client, ITcAdsSymbol symbol, List<string> texts)
        {
            Type type = ((ITcAdsSymbol5)symbol).DataType.ManagedType;
            Type element = type.GetElementType();
            Array current = (Array)client.ReadSymbol(symbol);
            for (int i = 0; i < texts.Count && i < current.Length; i++)
                current.SetValue(Parse(texts[i], element), i);
            client.WriteSymbol(symbol, current);
        }

        private static object Parse(string text, Type type)
        {
            text = text.Trim();
            if (type == typeof(string)) return text;
            if (type == typeof(bool))
                return text == "1" || text.Equals("true", StringComparison.OrdinalIgnoreCase);
            if (type == typeof(TimeSpan))
                return TimeSpan.FromMilliseconds(double.Parse(text, CultureInfo.InvariantCulture));
            if (type == typeof(DateTime))
                return DateTime.Parse(text, CultureInfo.InvariantCulture);
            return Convert.ChangeType(double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture), type, CultureInfo.InvariantCulture);
        }

        #endregion

        #region PLC -> XML
        private void Fill(XmlDocument doc, string netId, int port, string symName, string xPath, bool addMissing)
        {
            using (TcAdsClient client = Connect(netId, port))
            {
                List<ITcAdsSymbol> all = AllSymbols(client);
                string prefix = symName ?? "";
                if (prefix != "" && !all.Any(s => RelativePath(prefix, s.Name) != null))
                    throw new AdsErrorException(AdsErrorCode.DeviceSymbolNotFound, "Symbol not found: " + symName);
                XmlElement target = Target(doc, xPath, symName, addMissing);
                if (target == null) return;
                foreach (ITcAdsSymbol s in all)
                {
                    List<string> path = RelativePath(prefix, s.Name);
                    if (path == null || IsParent(s, all)) continue;
                    XmlElement element = target;
                    for (int k = 0; k < path.Count && element != null; k++)
                        element = Child(element, path[k], addMissing);
                    if (element == null) continue;
                    SetValue(element, client.ReadSymbol(s), addMissing);
                }
            }
        }

        private static List<ITcAdsSymbol> AllSymbols(TcAdsClient client)
        {
            return client.Device.AllSymbols().Select(s => client.ReadSymbolInfo(s.Name)).Where(s => s != null).ToList();
        }

        /// <summary>A structure whose members are symbols themselves is written through its members.</summary>
        private static bool IsParent(ITcAdsSymbol s, List<ITcAdsSymbol> all)
        {
            return all.Any(o => o.Name.Length > s.Name.Length && o.Name.StartsWith(s.Name, StringComparison.OrdinalIgnoreCase) && (o.Name[s.Name.Length] == '.' || o.Name[s.Name.Length] == '['));
        }

        /// <summary>The element path of a symbol below the symbol named by prefix; null when outside it.</summary>
        private static List<string> RelativePath(string prefix, string name)
        {
            string rest;
            List<string> path = new List<string>();
            if (prefix == "")
            {
                if (name.StartsWith("."))
                {
                    path.Add(GlobalElement);
                    rest = name.Substring(1);
                }
                else rest = name;
            }
            else if (name.Equals(prefix, StringComparison.OrdinalIgnoreCase)) rest = "";
            else if (name.StartsWith(prefix + ".", StringComparison.OrdinalIgnoreCase) || (prefix.EndsWith(".") && name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)))
                rest = name.Substring(prefix.EndsWith(".") ? prefix.Length : prefix.Length + 1);
            else if (name.StartsWith(prefix + "[", StringComparison.OrdinalIgnoreCase)) rest = name.Substring(prefix.Length);
            else return null;
            path.AddRange(rest.Split(new[] { '.' }, StringSplitOptions.RemoveEmptyEntries));
            return path;
        }

        /// <summary>The element at the XPath (made when missing), or the document element.</summary>
        private static XmlElement Target(XmlDocument doc, string xPath, string symName, bool addMissing)
        {
            if (string.IsNullOrEmpty(xPath))
            {
                if (doc.DocumentElement == null) doc.AppendChild(doc.CreateElement(DefaultRoot));
                return doc.DocumentElement;
            }
            XmlElement found = doc.SelectSingleNode(xPath) as XmlElement;
            if (found != null || !addMissing) return found;
            string[] parts = xPath.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            XmlElement current = doc.DocumentElement;
            if (current == null)
            {
                current = doc.CreateElement(XmlConvert.EncodeLocalName(parts[0]));
                doc.AppendChild(current);
            }
            for (int i = 1; i < parts.Length; i++)
                current = Child(current, parts[i], true);
            return current;
        }

        /// <summary>The child of that name ("Name[2]" is the third "Name" element), made when missing.</summary>
        private static XmlElement Child(XmlElement parent, string name, bool addMissing)
        {
            int index = 0;
            int bracket = name.IndexOf('[');
            if (bracket >= 0)
            {
                int.TryParse(name.Substring(bracket + 1).TrimEnd(']'), NumberStyles.Integer, CultureInfo.InvariantCulture, out index);
                name = name.Substring(0, bracket);
            }
            string local = XmlConvert.EncodeLocalName(name);
            List<XmlElement> same = Elements(parent).Where(e => e.Name == local).ToList();
            if (index < same.Count) return same[index];
            if (!addMissing) return null;
            XmlElement added = null;
            for (int i = same.Count; i <= index; i++)
            {
                added = parent.OwnerDocument.CreateElement(local);
                parent.AppendChild(added);
            }
            return added;
        }

        private static void SetValue(XmlElement element, object value, bool addMissing)
        {
            Array array = value as Array;
            if (array == null)
            {
                element.InnerText = Format(value);
                return;
            }
            XmlElement parent = (XmlElement)element.ParentNode;
            List<XmlElement> items = Elements(parent).Where(e => e.Name == element.Name).ToList();
            int i = 0;
            foreach (object item in array)
            {
                XmlElement e;
                if (i < items.Count) e = items[i];
                else if (addMissing)
                {
                    e = parent.OwnerDocument.CreateElement(element.Name);
                    parent.InsertAfter(e, items.Count > 0 ? items[items.Count - 1] : element);
                    items.Add(e);
                }
                else break;
                e.InnerText = Format(item);
                i++;
            }
        }

        private static string Format(object value)
        {
            if (value == null) return "";
            if (value is bool) return XmlConvert.ToString((bool)value);
            if (value is float) return XmlConvert.ToString((float)value);
            if (value is double) return XmlConvert.ToString((double)value);
            if (value is TimeSpan) return ((uint)((TimeSpan)value).TotalMilliseconds).ToString(CultureInfo.InvariantCulture);
            if (value is DateTime) return ((DateTime)value).ToString("s", CultureInfo.InvariantCulture);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }
        #endregion
    }
}
