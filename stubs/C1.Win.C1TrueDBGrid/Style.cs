// Stand-in for ComponentOne C1.Win.C1TrueDBGrid: Style, the look of a grid, split, column or cell,
// applied to the DataGridView's cell styles when the grid formats a cell.
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    public class GridBorder
    {
        public BorderTypeEnum BorderType { get; set; }
        public Color Color { get; set; } = Color.Black;
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public int Bottom { get; set; }
    }

    /// <summary>A divider line between rows or columns.</summary>
    public class GridLines
    {
        public Color Color { get; set; } = SystemColors.ControlDark;
        public LineStyleEnum Style { get; set; } = LineStyleEnum.Single;
    }

    public class Style
    {
        internal Style Parent;
        private Color? backColor, foreColor, backColor2;
        private Font font;
        private AlignHorzEnum? hAlign;
        private AlignVertEnum? vAlign;
        private bool? wrapText;
        private TextWrapping? wrap;
        private GradientModeEnum? gradientMode;

        public Style() { }
        public Style(string name) { Name = name; }

        public string Name { get; set; } = "";
        public Color BackColor { get { return backColor ?? Parent?.BackColor ?? Color.Empty; } set { backColor = value; } }
        public Color BackColor2 { get { return backColor2 ?? Parent?.BackColor2 ?? Color.Empty; } set { backColor2 = value; } }
        public Color ForeColor { get { return foreColor ?? Parent?.ForeColor ?? Color.Empty; } set { foreColor = value; } }
        public Font Font { get { return font ?? Parent?.Font ?? Control.DefaultFont; } set { font = value; } }
        public AlignHorzEnum HorizontalAlignment { get { return hAlign ?? Parent?.HorizontalAlignment ?? AlignHorzEnum.General; } set { hAlign = value; } }
        public AlignVertEnum VerticalAlignment { get { return vAlign ?? Parent?.VerticalAlignment ?? AlignVertEnum.Center; } set { vAlign = value; } }
        public bool WrapText { get { return wrapText ?? Parent?.WrapText ?? false; } set { wrapText = value; } }
        public TextWrapping Wrap { get { return wrap ?? Parent?.Wrap ?? TextWrapping.NoWrap; } set { wrap = value; } }
        public GradientModeEnum GradientMode { get { return gradientMode ?? Parent?.GradientMode ?? GradientModeEnum.None; } set { gradientMode = value; } }
        public StringTrimming Trimming { get; set; } = StringTrimming.Character;
        public GridBorder Borders { get; } = new GridBorder();
        public Image ForegroundImage { get; set; }
        public ForeGroundPicturePositionEnum ForeGroundPicturePosition { get; set; } = ForeGroundPicturePositionEnum.LeftOfText;
        public Image BackgroundImage { get; set; }
        public BackgroundPictureDrawModeEnum BackgroundPictureDrawMode { get; set; }
        public bool Locked { get; set; }

        public void ResetBackColor() { backColor = null; }
        public void ResetForeColor() { foreColor = null; }
        public void ResetForegroundImage() { ForegroundImage = null; }
        public void ResetBackgroundImage() { BackgroundImage = null; }
        public void ResetFont() { font = null; }
        public void ResetWrapText() { wrapText = null; wrap = null; }
        public void ResetTrimming() { Trimming = StringTrimming.Character; }
        /// <summary>
        /// Trimming, Locked, Borders and ForeGroundPicturePosition are left as they are, while the
        /// real Style.Reset returns every property to its default or inherited value.
        /// </summary>
        public void Reset()
        {
            backColor = foreColor = backColor2 = null; font = null; hAlign = null; vAlign = null; wrapText = null; wrap = null; gradientMode = null;
            ForegroundImage = null; BackgroundImage = null;
        }

        /// <summary>Copies every value this style sets into a DataGridView cell style.</summary>
        internal void ApplyTo(DataGridViewCellStyle cs)
        {
            // Only colours, font, alignment and wrapping reach the cell; BackColor2, GradientMode,
            // Borders and both images are never drawn, whereas the real grid paints gradients,
            // borders and pictures from a style.
            if (backColor.HasValue && backColor.Value != Color.Empty) cs.BackColor = backColor.Value;
            if (foreColor.HasValue && foreColor.Value != Color.Empty) cs.ForeColor = foreColor.Value;
            if (font != null) cs.Font = font;
            if (hAlign.HasValue && hAlign.Value != AlignHorzEnum.General || vAlign.HasValue)
                cs.Alignment = ToAlignment(HorizontalAlignment, VerticalAlignment);
            if (wrapText.HasValue || wrap.HasValue)
                cs.WrapMode = WrapText || Wrap == TextWrapping.Wrap || Wrap == TextWrapping.WordWrap ? DataGridViewTriState.True : DataGridViewTriState.False;
        }

        /// <summary>A style holding the look a DataGridView cell style gives.</summary>
        internal static Style From(DataGridViewCellStyle cs, Style parent)
        {
            var s = new Style { Parent = parent };
            s.backColor = cs.BackColor; s.foreColor = cs.ForeColor; s.font = cs.Font;
            return s;
        }

        internal static DataGridViewContentAlignment ToAlignment(AlignHorzEnum h, AlignVertEnum v)
        {
            int col = h == AlignHorzEnum.Center ? 1 : h == AlignHorzEnum.Far ? 2 : 0;
            int row = v == AlignVertEnum.Top ? 0 : v == AlignVertEnum.Bottom ? 2 : 1;
            DataGridViewContentAlignment[] all = {
                DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopRight,
                DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight,
                DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.BottomRight };
            return all[row * 3 + col];
        }

        internal void CopyFrom(Style s)
        {
            backColor = s.backColor; foreColor = s.foreColor; backColor2 = s.backColor2; font = s.font;
            hAlign = s.hAlign; vAlign = s.vAlign; wrapText = s.wrapText; wrap = s.wrap; gradientMode = s.gradientMode;
            Trimming = s.Trimming; ForegroundImage = s.ForegroundImage; ForeGroundPicturePosition = s.ForeGroundPicturePosition;
        }
    }
}
