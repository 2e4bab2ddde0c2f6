// Stands in for the gauge classes of ComponentOne C1Gauge (C1.Win.C1Gauge) that the gauge designers
// of 005_C1WinC1GaugeDesign call: a gauge with its decorators, face and cover shapes and pointers,
// saved to and loaded from XML, and the name lists the item name editors offer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;

namespace C1.Win.C1Gauge
{
    /// <summary>
    /// The control that holds gauges, with the fonts and images they share by name.
    /// </summary>
    public class C1Gauge : Control
    {
        public Dictionary<string, Font> CommonFonts { get; } = new Dictionary<string, Font>();

        public Dictionary<string, Image> CommonImages { get; } = new Dictionary<string, Image>();
    }

    public class C1GaugeBase : Component
    {
        private C1Gauge owner;

        public C1GaugeBase()
        {
            Decorators = new GaugeItemCollection<C1GaugeDecorator>(this);
            FaceShapes = new GaugeItemCollection<C1GaugeBaseShape>(this);
            CoverShapes = new GaugeItemCollection<C1GaugeBaseShape>(this);
            MorePointers = new GaugeItemCollection<C1GaugePointer>(this);
        }

        public event EventHandler BeforeOwnerChanged;

        public event EventHandler AfterOwnerChanged;

        public C1Gauge Owner
        {
            get { return owner; }
            set
            {
                if (value == owner)
                {
                    return;
                }
                BeforeOwnerChanged?.Invoke(this, EventArgs.Empty);
                owner = value;
                AfterOwnerChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public GaugeItemCollection<C1GaugeDecorator> Decorators { get; }

        public GaugeItemCollection<C1GaugeBaseShape> FaceShapes { get; }

        public GaugeItemCollection<C1GaugeBaseShape> CoverShapes { get; }

        public GaugeItemCollection<C1GaugePointer> MorePointers { get; }

        /// <summary>
        /// Named colour maps: value thresholds and their colours.
        /// </summary>
        public Dictionary<string, SortedList<double, Color>> ColorMaps { get; } = new Dictionary<string, SortedList<double, Color>>();

        /// <summary>
        /// Named image maps: value thresholds and their images.
        /// </summary>
        public Dictionary<string, SortedList<double, Image>> ImageMaps { get; } = new Dictionary<string, SortedList<double, Image>>();

        /// <summary>
        /// Saves the whole gauge (decorators, shapes, pointers) as XML.
        /// </summary>
        public void Save(string fileName)
        {
            ToXml(false).Save(fileName);
        }

        /// <summary>
        /// Replaces the gauge's items by those of a document written by Save.
        /// </summary>
        public void Load(XmlDocument doc)
        {
            FromXml(doc.DocumentElement, false);
        }

        /// <summary>
        /// Saves the appearance only: the face and cover shapes.
        /// </summary>
        public void SaveView(string fileName)
        {
            ToXml(true).Save(fileName);
        }

        public void LoadView(string fileName)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(fileName);
            FromXml(doc.DocumentElement, true);
        }

        private IEnumerable<KeyValuePair<string, IList>> Lists(bool viewOnly)
        {
            if (!viewOnly)
            {
                yield return new KeyValuePair<string, IList>("Decorators", Decorators);
            }
            yield return new KeyValuePair<string, IList>("FaceShapes", FaceShapes);
            yield return new KeyValuePair<string, IList>("CoverShapes", CoverShapes);
            if (!viewOnly)
            {
                yield return new KeyValuePair<string, IList>("MorePointers", MorePointers);
            }
        }

        private XmlDocument ToXml(bool viewOnly)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement(GetType().Name);
            doc.AppendChild(root);
            foreach (KeyValuePair<string, IList> list in Lists(viewOnly))
            {
                XmlElement el = doc.CreateElement(list.Key);
                root.AppendChild(el);
                C1GaugeItem.WriteItems(el, list.Value);
            }
            return doc;
        }

        private void FromXml(XmlElement root, bool viewOnly)
        {
            foreach (KeyValuePair<string, IList> list in Lists(viewOnly))
            {
                list.Value.Clear();
                XmlElement el = root[list.Key];
                if (el != null)
                {
                    C1GaugeItem.ReadItems(el, list.Value);
                }
            }
        }
    }

    /// <summary>
    /// A list of gauge items; an item added to it belongs to the list's parent (gauge or item).
    /// </summary>
    public class GaugeItemCollection<T> : Collection<T> where T : C1GaugeItem
    {
        private readonly object parent;

        public GaugeItemCollection(object parent)
        {
            this.parent = parent;
        }

        protected override void InsertItem(int index, T item)
        {
            item.Parent = parent;
            base.InsertItem(index, item);
        }

        protected override void SetItem(int index, T item)
        {
            item.Parent = parent;
            base.SetItem(index, item);
        }
    }

    /// <summary>
    /// An element of a gauge; its simple properties and item lists are saved as XML.
    /// </summary>
    public abstract class C1GaugeItem
    {
        public string Name { get; set; } = "";

        [Browsable(false)]
        public object Parent { get; internal set; }

        [Browsable(false)]
        public C1GaugeBase Gauge
        {
            get { return Parent as C1GaugeBase ?? (Parent as C1GaugeItem)?.Gauge; }
        }

        protected static void FillNames(IList list, IEnumerable<string> names)
        {
            list.Clear();
            List<string> sorted = new List<string>(names);
            sorted.Sort(StringComparer.CurrentCultureIgnoreCase);
            foreach (string n in sorted)
            {
                list.Add(n);
            }
        }

        internal static void WriteItems(XmlElement el, IList items)
        {
            foreach (C1GaugeItem item in items)
            {
                XmlElement child = el.OwnerDocument.CreateElement(item.GetType().Name);
                el.AppendChild(child);
                foreach (PropertyInfo p in item.GetType().GetProperties())
                {
                    if (typeof(IList).IsAssignableFrom(p.PropertyType))
                    {
                        XmlElement sub = el.OwnerDocument.CreateElement(p.Name);
                        child.AppendChild(sub);
                        WriteItems(sub, (IList)p.GetValue(item, null));
                    }
                    else if (p.CanWrite && p.GetSetMethod() != null && p.GetValue(item, null) != null)
                    {
                        child.SetAttribute(p.Name, Convert.ToString(p.GetValue(item, null), CultureInfo.InvariantCulture));
                    }
                }
            }
        }

        internal static void ReadItems(XmlElement el, IList items)
        {
            foreach (XmlNode node in el.ChildNodes)
            {
                XmlElement child = node as XmlElement;
                Type t = child == null ? null : typeof(C1GaugeItem).Assembly.GetType(typeof(C1GaugeItem).Namespace + "." + child.Name);
                if (t == null || !typeof(C1GaugeItem).IsAssignableFrom(t))
                {
                    continue;
                }
                C1GaugeItem item = (C1GaugeItem)Activator.CreateInstance(t);
                foreach (XmlAttribute a in child.Attributes)
                {
                    PropertyInfo p = t.GetProperty(a.Name);
                    if (p != null && p.CanWrite && p.GetSetMethod() != null)
                    {
                        p.SetValue(item, Convert.ChangeType(a.Value, p.PropertyType, CultureInfo.InvariantCulture), null);
                    }
                }
                foreach (XmlNode sub in child.ChildNodes)
                {
                    PropertyInfo p = sub is XmlElement ? t.GetProperty(sub.Name) : null;
                    if (p != null && typeof(IList).IsAssignableFrom(p.PropertyType))
                    {
                        ReadItems((XmlElement)sub, (IList)p.GetValue(item, null));
                    }
                }
                items.Add(item);
            }
        }
    }

    public class C1GaugeDecorator : C1GaugeItem
    {
        public string FontName { get; set; } = "";

        public string ColorMapName { get; set; } = "";

        public string ImageMapName { get; set; } = "";

        public void FillCommonFontNames(IList list)
        {
            FillNames(list, Gauge?.Owner?.CommonFonts.Keys ?? new Dictionary<string, Font>().Keys);
        }

        public void FillColorMapNames(IList list)
        {
            FillNames(list, Gauge?.ColorMaps.Keys ?? new Dictionary<string, SortedList<double, Color>>().Keys);
        }

        public void FillImageMapNames(IList list)
        {
            FillNames(list, Gauge?.ImageMaps.Keys ?? new Dictionary<string, SortedList<double, Image>>().Keys);
        }
    }

    public class C1GaugePointer : C1GaugeItem
    {
        public double Value { get; set; }
    }

    /// <summary>
    /// A face or cover shape; its clippings cut it by other shapes of the gauge.
    /// </summary>
    public class C1GaugeBaseShape : C1GaugeItem
    {
        public C1GaugeBaseShape()
        {
            Clippings = new GaugeItemCollection<C1GaugeClipping>(this);
        }

        public GaugeItemCollection<C1GaugeClipping> Clippings { get; }
    }

    public class C1GaugeCaption : C1GaugeBaseShape
    {
        public string Text { get; set; } = "";

        public string FontName { get; set; } = "";

        public void FillCommonFontNames(IList list)
        {
            FillNames(list, Gauge?.Owner?.CommonFonts.Keys ?? new Dictionary<string, Font>().Keys);
        }
    }

    public class C1GaugeImage : C1GaugeBaseShape
    {
        public string ImageName { get; set; } = "";

        public void FillCommonImageNames(IList list)
        {
            FillNames(list, Gauge?.Owner?.CommonImages.Keys ?? new Dictionary<string, Image>().Keys);
        }
    }

    public class C1GaugeClipping : C1GaugeItem
    {
        public string ShapeName { get; set; } = "";

        /// <summary>
        /// The names of the gauge's face and cover shapes, other than the clipped shape itself.
        /// </summary>
        public void FillShapeNames(IList list)
        {
            List<string> names = new List<string>();
            C1GaugeBase gauge = Gauge;
            if (gauge != null)
            {
                foreach (C1GaugeBaseShape s in gauge.FaceShapes)
                {
                    if (s.Name != "" && s != Parent) names.Add(s.Name);
                }
                foreach (C1GaugeBaseShape s in gauge.CoverShapes)
                {
                    if (s.Name != "" && s != Parent) names.Add(s.Name);
                }
            }
            FillNames(list, names);
        }
    }
}

namespace C1.Shared.Design.C1Gauge
{
    public enum GaugeTemplateType
    {
        Radial,
        Linear
    }

    public static class C1GaugeDesignerHelper
    {
        /// <summary>
        /// Lets the user pick a gauge template (an XML file saved by C1GaugeBase.Save); null when
        /// the user cancels.
        /// </summary>
        public static XmlDocument LoadTemplate(GaugeTemplateType templateType, string gaugeTypeName)
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = "XML files|*.xml|All files|*.*";
                dlg.Title = string.Format("{0} template for {1}", templateType, gaugeTypeName);
                if (dlg.ShowDialog() != DialogResult.OK)
                {
                    return null;
                }
                XmlDocument doc = new XmlDocument();
                doc.Load(dlg.FileName);
                return doc;
            }
        }
    }
}

namespace C1.Util.Localization
{
    public static class C1Localizer
    {
        /// <summary>
        /// The text in the user interface language; the stand-in holds no translations, so the
        /// given (English) text.
        /// </summary>
        public static string GetString(string text)
        {
            return text;
        }
    }
}
