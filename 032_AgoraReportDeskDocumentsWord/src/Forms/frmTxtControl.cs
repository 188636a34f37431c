using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Word.Forms
{
	/// <summary>
	/// The off-screen form that hosts a TX Text Control while a Word document is converted to HTML.
	/// </summary>
	public class frmTxtControl : Form
	{
		private TXTextControl.TextControl textControl1;

		public frmTxtControl()
		{
			textControl1 = new TXTextControl.TextControl();
			textControl1.Name = "textControl1";
			textControl1.Dock = DockStyle.Fill;
			Controls.Add(textControl1);
			// the control exists before a caller reaches it through GetTextControl
			textControl1.CreateControl();
		}

		public TXTextControl.TextControl GetTextControl
		{
			get { return textControl1; }
		}
	}
}
