/*
 * Builds a fixed-size modal dialog with a prompt, one text box (masked when asked) and OK and
 * Cancel buttons, shows it, and returns what was typed. The two shorter Show overloads pass no
 * owner into the full overload, and one of them also turns masking off. The full overload creates
 * the box, disposes it when done, and turns any result other than OK into an exception.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Common
{
	/// <summary>
	/// Asks for one line of text. Show gives the text entered, or throws when the box is
	/// cancelled.
	/// </summary>
	public sealed class InputBox : Form
	{
		private Label lblPrompt;
		private TextBox txtValue;
		private Button cmdOK;
		private Button cmdCancel;

		private InputBox(string title, string prompt, string defaultValue, bool password, string okText, string cancelText, Icon icon)
		{
			Text = title;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = false;
			MaximizeBox = false;
			ClientSize = new Size(360, 110);
			// Without an icon the caption shows none, rather than the default form icon.
			if (icon != null)
				Icon = icon;
			else
				ShowIcon = false;
			lblPrompt = new Label();
			lblPrompt.Text = prompt;
			lblPrompt.SetBounds(10, 10, 340, 35);
			txtValue = new TextBox();
			txtValue.Name = "txtValue";
			txtValue.Text = defaultValue;
			txtValue.UseSystemPasswordChar = password;
			txtValue.SetBounds(10, 48, 340, 20);
			cmdOK = new Button();
			cmdOK.Name = "cmdOK";
			cmdOK.Text = okText;
			cmdOK.UseMnemonic = true;
			cmdOK.SetBounds(194, 78, 75, 23);
			// DialogResult on each button closes the modal dialog with that result when it is
			// clicked; AcceptButton and CancelButton below tie Enter and Escape to the same two
			// buttons.
			cmdOK.DialogResult = DialogResult.OK;
			cmdCancel = new Button();
			cmdCancel.Text = cancelText;
			cmdCancel.SetBounds(275, 78, 75, 23);
			cmdCancel.DialogResult = DialogResult.Cancel;
			Controls.AddRange(new Control[] { lblPrompt, txtValue, cmdOK, cmdCancel });
			AcceptButton = cmdOK;
			CancelButton = cmdCancel;
		}

		public static string Show(string title, string prompt, string defaultValue, string okText, string cancelText, Icon icon)
		{
			return Show(null, title, prompt, defaultValue, false, okText, cancelText, icon);
		}

		public static string Show(string title, string prompt, string defaultValue, bool password, string okText, string cancelText, Icon icon)
		{
			return Show(null, title, prompt, defaultValue, password, okText, cancelText, icon);
		}

		public static string Show(IWin32Window owner, string title, string prompt, string defaultValue, bool password, string okText, string cancelText, Icon icon)
		{
			using (InputBox box = new InputBox(title, prompt, defaultValue, password, okText, cancelText, icon))
			{
				// Closing the window from its caption also gives a result other than OK, so it
				// throws just as Cancel does.
				if (box.ShowDialog(owner) != DialogResult.OK)
					throw new Exception("Cancelled");
				// The text is read while still inside the using block, before the form is
				// disposed.
				return box.txtValue.Text;
			}
		}
	}
}
