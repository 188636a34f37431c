using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Excel
{
	/// <summary>
	/// Holds the web browser that shows a published sheet; the preview panel takes the browser.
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
