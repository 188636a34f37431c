/*
 * A fixed-size dialog asks for a link address under the given window title. OK and Cancel close it
 * with their dialog results, and SelectedURL reads the typed address back afterwards.
 */
using System;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.URL
{
	/// <summary>
	/// Asks for the address of a new web link; the title it is created under is shown.
	/// </summary>
	public class frmNewURL : Form
	{
		private Label lblTitle;
		private TextBox txtURL;
		private Button cmdOK;
		private Button cmdCancel;

		public frmNewURL(string title)
		{
			Text = title;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			ClientSize = new System.Drawing.Size(360, 90);
			lblTitle = new Label();
			lblTitle.Text = "URL:";
			lblTitle.SetBounds(10, 14, 40, 20);
			txtURL = new TextBox();
			// The names "txtURL" and "cmdOK" are what Controls.Find looks up when the dialog is
			// answered without a user.
			txtURL.Name = "txtURL";
			// The box starts with the scheme already typed.
			txtURL.Text = "http://";
			txtURL.SetBounds(55, 10, 295, 20);
			cmdOK = new Button();
			cmdOK.Name = "cmdOK";
			cmdOK.Text = "OK";
			cmdOK.SetBounds(194, 55, 75, 23);
			cmdOK.DialogResult = DialogResult.OK;
			cmdCancel = new Button();
			cmdCancel.Text = "Cancel";
			cmdCancel.SetBounds(275, 55, 75, 23);
			cmdCancel.DialogResult = DialogResult.Cancel;
			Controls.AddRange(new Control[] { lblTitle, txtURL, cmdOK, cmdCancel });
			// Enter presses OK and Escape presses Cancel.
			AcceptButton = cmdOK;
			CancelButton = cmdCancel;
		}

		public string SelectedURL
		{
			get { return txtURL.Text.Trim(); }
		}
	}
}
