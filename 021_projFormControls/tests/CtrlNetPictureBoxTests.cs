/*
 * Checks how ctrlNetPictureBox fits an image into its area. A blank PNG of a given pixel size is
 * written to a temp file, and the control is shown on a form and given that file name. The bounds
 * of its inner PictureBox are read once loading has finished. The expected rectangles keep the
 * image's aspect ratio and centre it horizontally.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using projFormControls;
using Xunit;

public class CtrlNetPictureBoxTests
{
    private static string MakeImage(int w, int h)
    {
        string f = Path.Combine(Path.GetTempPath(), "netpic_" + Guid.NewGuid().ToString("N") + ".png");
        using (Bitmap bmp = new Bitmap(w, h))
            bmp.Save(f, ImageFormat.Png);
        return f;
    }

    private static Rectangle ShowScaled(string file, Size size)
    {
        using (Form form = new Form())
        {
            ctrlNetPictureBox ctrl = new ctrlNetPictureBox();
            ctrl.Size = size;
            form.Controls.Add(ctrl);
            form.Show();
            // The inner box is found by its control name, pic.
            PictureBox pic = (PictureBox)ctrl.Controls["pic"];

            bool loaded = false;
            // LoadCompleted fires after an asynchronous load. The loop below pumps messages until
            // it fires, for at most ten seconds.
            pic.LoadCompleted += (s, e) => loaded = true;
            ctrl.fileName = file;
            Stopwatch sw = Stopwatch.StartNew();
            while (!loaded && sw.ElapsedMilliseconds < 10000)
                Application.DoEvents();
            // One more pass lets the control place pic after the load.
            Application.DoEvents();
            return pic.Bounds;
        }
    }

    [Fact]
    public void FileName_ShowsWideImageFittedAndCentred()
    {
        string f = MakeImage(400, 200);
        try
        {
            // Ratio 2 in 100x40: height limits to 40, width 80, centred 10 from the left.
            Assert.Equal(new Rectangle(10, 0, 80, 40), ShowScaled(f, new Size(100, 40)));
        }
        finally { File.Delete(f); }
    }

    [Fact]
    public void FileName_ShowsTallImageFittedToHeight()
    {
        string f = MakeImage(100, 200);
        try
        {
            // Ratio 0.5 in 100x100: height 100 gives width 50, centred 25 from the left.
            Assert.Equal(new Rectangle(25, 0, 50, 100), ShowScaled(f, new Size(100, 100)));
        }
        finally { File.Delete(f); }
    }
}
