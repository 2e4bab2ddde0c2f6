// Stand-in for ComponentOne C1.Win.C1SuperTooltip: C1SuperTooltip shows its (HTML) tips through a
// Windows Forms ToolTip with the tags taken out; C1SuperErrorProvider is an ErrorProvider.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace C1.Win.C1SuperTooltip
{
    public class C1SuperLabelLinkClickedEventArgs : EventArgs
    {
        public C1SuperLabelLinkClickedEventArgs(string hRef) { HRef = hRef; }
        public string HRef { get; }
    }

    public delegate void C1SuperLabelLinkClickedEventHandler(object sender, C1SuperLabelLinkClickedEventArgs e);

    public class C1SuperTooltip : ToolTip
    {
        private readonly Dictionary<Control, string> tips = new Dictionary<Control, string>();

        public C1SuperTooltip() { }
        public C1SuperTooltip(IContainer container) : base(container) { }

        public Font Font { get; set; } = new Font("Tahoma", 8f);
        public RightToLeft RightToLeft { get; set; } = RightToLeft.Inherit;
        public bool HitTestVisible { get; set; }
        public event C1SuperLabelLinkClickedEventHandler LinkClicked;

        internal static string Plain(string html) => html == null ? null : System.Net.WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(html, @"<br\s*/?>|</p>|</div>|</tr>", "\n", RegexOptions.IgnoreCase), "<[^>]*>", ""));

        /// <summary>Sets the tip of a control; GetToolTip gives back the text as it was set.</summary>
        public new void SetToolTip(Control control, string caption)
        {
            if (control == null) return;
            if (string.IsNullOrEmpty(caption)) tips.Remove(control); else tips[control] = caption;
            base.SetToolTip(control, Plain(caption));
        }

        public new string GetToolTip(Control control) => control != null && tips.TryGetValue(control, out var s) ? s : "";

        public new void RemoveAll() { tips.Clear(); base.RemoveAll(); }

        public new void Show(string text, IWin32Window window, Point point, int duration) => base.Show(Plain(text), window, point, duration);
        public new void Show(string text, IWin32Window window, Point point) => base.Show(Plain(text), window, point);
        public new void Show(string text, IWin32Window window) => base.Show(Plain(text), window);

        /// <summary>Raises LinkClicked for a link of the tip text (the first href).</summary>
        public void OnLinkClicked(string href) => LinkClicked?.Invoke(this, new C1SuperLabelLinkClickedEventArgs(href));
    }

    public class C1SuperErrorProvider : ErrorProvider
    {
        public C1SuperErrorProvider() { }
        public C1SuperErrorProvider(IContainer container) : base(container) { }
        /// <summary>
        /// Setting this property changes nothing in this stub: nothing reads it, and errors keep
        /// the plain tooltip of the Windows Forms ErrorProvider, while ComponentOne's
        /// C1SuperErrorProvider shows its error text through the C1SuperTooltip assigned here.
        /// </summary>
        public C1SuperTooltip ToolTip { get; set; }
    }
}
