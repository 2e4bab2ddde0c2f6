/*
 * Loads an image asynchronously into the inner picture box `pic` and fits it to the control.
 * Setting `fileName` starts the load. When a load completes, or when the control is resized,
 * `resizePic` runs. It makes `pic` the largest rectangle with the image's aspect ratio that fits
 * the control, centred. Every exception in these paths is caught and dropped, so a failed fit
 * leaves `pic` where it was.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace projFormControls
{
    public partial class ctrlNetPictureBox
    {
        private string fName;
        public ctrlNetPictureBox()
        {
            SizeChanged += ctrlNetPictureBox_SizeChanged;
            InitializeComponent();
        }

        public string fileName
        {
            get
            {
                return fName;
            }
            set
            {
                fName = value;
                // CompareString treats null the same as an empty string, so null or "" starts no
                // load and keeps the current image.
                if (Operators.CompareString(fName, "", false) != 0)
                    pic.LoadAsync(fName);
            }
        }

        private void ctrlNetPictureBox_SizeChanged(object sender, EventArgs e)
        {
            try
            {
                resizePic();
            }
            catch (Exception ex)
            {
            }
        }

        private void pic_LoadCompleted(object sender, AsyncCompletedEventArgs e)
        {
            try
            {
                resizePic();
            }
            catch (Exception ex)
            {
            }
        }

        public void resizePic()
        {
            try
            {
                if (pic.Image == null)
                    return;
                // For example, a 400x200 image gives 2.0. In a 100x100 control the width wins,
                // giving 100x50 with yloc (100-50)/2 = 25.
                float aspectRatio = pic.Image.Width / (float)pic.Image.Height;
                float mxScaleHeight;
                float mxScaleWidth;
                float xloc = 0f;
                float yloc = 0f;
                if (aspectRatio > 1f)
                {
                    mxScaleWidth = Width;
                    mxScaleHeight = Width / aspectRatio;
                }
                else
                {
                    mxScaleHeight = Height;
                    mxScaleWidth = Height * aspectRatio;
                }
                // The first pick can overflow the other side. With ratio 2 in a 300x100 control,
                // 300x150 is clamped to 100 high and 200 wide, so xloc is 50.
                if (mxScaleHeight > Height)
                {
                    mxScaleHeight = Height;
                    mxScaleWidth = mxScaleHeight * aspectRatio;
                }
                if (mxScaleWidth > Width)
                {
                    mxScaleWidth = Width;
                    mxScaleHeight = mxScaleWidth / aspectRatio;
                }
                if (Height > mxScaleHeight)
                    yloc = (Height - mxScaleHeight) / 2f;
                if (Width > mxScaleWidth)
                    xloc = (Width - mxScaleWidth) / 2f;
                // Math.Round rounds halves to even, so a centring offset of 12.5 becomes 12.
                pic.Top = (int)Math.Round(yloc);
                pic.Left = (int)Math.Round(xloc);
                pic.Height = (int)Math.Round(mxScaleHeight);
                pic.Width = (int)Math.Round(mxScaleWidth);
            }
            catch (Exception ex)
            {
            }
        }
    }
}
