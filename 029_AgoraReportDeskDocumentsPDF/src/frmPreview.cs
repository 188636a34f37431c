using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.PDF
{
	/// <summary>
	/// Holds the web browser that shows a PDF preview; the handler moves the browser into the
	/// panel that it hands to the console.
	/// </summary>
	public class frmPreview : Form
	{
		private WebBrowser wbPreview;

		public frmPreview()
		{
			wbPreview = new WebBrowser();
			wbPreview.Dock = DockStyle.Fill;
			Controls.Add(wbPreview);
			Text = "Preview";
		}

		public WebBrowser getWebBrowser()
		{
			return wbPreview;
		}

		public void navigate2(string filename)
		{
			wbPreview.Navigate(filename);
		}
	}
}
