using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Text.Forms
{
	/// <summary>
	/// Holds the panel with the web browser that shows a text document's preview page.
	/// </summary>
	public class frmPreview : Form
	{
		private Panel pnlPreview;
		private WebBrowser wbPreview;

		public frmPreview()
		{
			pnlPreview = new Panel();
			pnlPreview.Dock = DockStyle.Fill;
			wbPreview = new WebBrowser();
			wbPreview.Dock = DockStyle.Fill;
			pnlPreview.Controls.Add(wbPreview);
			Controls.Add(pnlPreview);
			Text = "Preview";
		}

		public void setPreviewHTML(string html)
		{
			wbPreview.DocumentText = html;
		}

		public Panel getPreviewPanel()
		{
			return pnlPreview;
		}
	}
}
