/*
 * Places the control returned by a new frmPreview instance as this panel's only child, and passes
 * navigate2 locations on to that instance.
 */
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Excel.Panels
{
	public class ExcelPublishedPreviewPanel : Panel
	{
		private frmPreview _form;
        public ExcelPublishedPreviewPanel()
		{
			_form = new frmPreview();
			Controls.Clear();
			Controls.Add(_form.getWebBrowser());
		}

		public void navigate2(string location)
		{
			_form.navigate2(location);
		}
	}
}
