/*
 * Holds the designer half of the control. `InitializeComponent` creates one picture box at the
 * origin. Because it stretches its image, the bounds set by `resizePic` alone decide the scaling.
 * Assigning `pic` there also hooks its `LoadCompleted` event.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace projFormControls
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    [ToolboxBitmap(typeof(PictureBox))]
    public partial class ctrlNetPictureBox : UserControl
    {
        // UserControl overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            pic = new PictureBox();
            ((System.ComponentModel.ISupportInitialize)this.pic).BeginInit();
            this.SuspendLayout();
            // 
            // pic
            // 
            this.pic.Location = new System.Drawing.Point(0, 0);
            this.pic.Name = "pic";
            this.pic.Size = new System.Drawing.Size(82, 75);
            this.pic.SizeMode = PictureBoxSizeMode.StretchImage;
            this.pic.TabIndex = 0;
            this.pic.TabStop = false;
            // 
            // ctrlNetPictureBox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8.0f, 16.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pic);
            this.Name = "ctrlNetPictureBox";
            ((System.ComponentModel.ISupportInitialize)this.pic).EndInit();
            this.ResumeLayout(false);
        }
        private PictureBox _pic;

        /// <summary>
        /// The setter unhooks `pic_LoadCompleted` from the old box before hooking the new one.
        /// Swapping boxes therefore never leaves a stale box triggering `resizePic`. Setting null
        /// just unhooks. Synchronized locks the instance during the swap.
        /// </summary>
        internal virtual PictureBox pic
        {
            get
            {
                return _pic;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_pic != null)
                    _pic.LoadCompleted -= pic_LoadCompleted;
                _pic = value;
                if (_pic != null)
                    _pic.LoadCompleted += pic_LoadCompleted;
            }
        }
    }
}
