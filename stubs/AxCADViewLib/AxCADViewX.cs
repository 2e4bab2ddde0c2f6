// Stands in for AxCADViewLib.AxCADViewX, the Windows Forms host of the CADViewX ActiveX control
// (an AxHost can't be shown under Mono): a plain Control that holds a CADViewLib.CADViewX and
// paints its drawing, fitted into the control. Members are those projNetSlide's ctrlNetSlide calls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CADViewLib;

namespace AxCADViewLib
{
    public class AxCADViewX : Control, ISupportInitialize
    {
        private readonly CADViewX ocx = new CADViewX();

        public AxCADViewX()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
        }

        /// <summary>
        /// The designer's saved control state; the stand-in keeps it and reads nothing from it.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        [DefaultValue("")]
        public string FileName
        {
            get { return ocx.FileName; }
            set
            {
                ocx.FileName = value;
                Invalidate();
            }
        }

        [Browsable(false)]
        public DXFImage DXFImage
        {
            get { return ocx.DXFImage; }
        }

        public TxDXFDrawMode DrawMode { get; set; }

        public TxAlign ImageAlign { get; set; }

        public Color BackGroundColor
        {
            get { return BackColor; }
            set { BackColor = value; }
        }

        public bool LayoutsBarVisible { get; set; }

        public bool ToolBarVisible { get; set; }

        public bool VScrollBarVisible { get; set; }

        /// <summary>
        /// The drawing is always shown fitted, so fit-to-screen only repaints it.
        /// </summary>
        public void DoToolButtonClick(TxToolButton Button)
        {
            if (Button == TxToolButton.btFitToScreen)
            {
                Invalidate();
            }
        }

        /// <summary>
        /// Registration of the viewer; the stand-in has nothing to register.
        /// </summary>
        public void StRg(string Name, string EMail, string Key)
        {
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            ocx.Draw(e.Graphics, ClientRectangle, BackColor, ForeColor);
            base.OnPaint(e);
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
