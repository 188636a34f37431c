using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.PowerPoint.Preview
{
    /// <summary>
    /// Holds the panel that shows a published slide's image, scaled to fit.
    /// </summary>
    public class frmPreview : Form
    {
        private Panel pnlPreview;
        private PictureBox picSlide;

        public frmPreview()
        {
            pnlPreview = new Panel();
            pnlPreview.Dock = DockStyle.Fill;
            picSlide = new PictureBox();
            picSlide.Dock = DockStyle.Fill;
            picSlide.SizeMode = PictureBoxSizeMode.Zoom;
            pnlPreview.Controls.Add(picSlide);
            Controls.Add(pnlPreview);
            Text = "Preview";
        }

        /// <summary>
        /// The image is read into memory, so the caller may delete the file straight after.
        /// </summary>
        public void LoadImage(string filename)
        {
            Image old = picSlide.Image;
            using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(filename)))
                picSlide.Image = new Bitmap(Image.FromStream(ms));
            if (old != null)
                old.Dispose();
        }

        public Panel GetPanel()
        {
            return pnlPreview;
        }

    }
}
