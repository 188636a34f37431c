/*
 * Shows the document text in a read-only sample box styled from the publishing options. The user
 * changes its font and colours through the standard dialogs. The sample's font name, size and
 * colours are copied back into the options only when OK is clicked. Cancelling or closing leaves
 * the options unchanged, because the other buttons only restyle the sample.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Text.Forms
{
	/// <summary>
	/// The publish dialog of a text document: the font and colours that it is published with,
	/// shown on the document's text; OK writes them into the publishing options.
	/// </summary>
	public class frmPublish : Form
	{
		private TextPublishingOptions _options;
		private TextBox txtSample;
		private Button cmdFont;
		private Button cmdBackColour;
		private Button cmdForeColour;
		private Button cmdOK;
		private Button cmdCancel;

		public frmPublish(TextPublishingOptions options, string text)
		{
			_options = options;
			Text = "Publish";
			ClientSize = new Size(420, 300);
			txtSample = new TextBox();
			txtSample.Multiline = true;
			txtSample.ReadOnly = true;
			txtSample.ScrollBars = ScrollBars.Both;
			txtSample.SetBounds(10, 10, 400, 240);
			txtSample.Text = text;
			// The font size comes straight from the options; a size of 0 or less makes the Font
			// constructor throw.
			txtSample.Font = new Font(options.FontName, options.FontSize);
			txtSample.BackColor = options.BackColor;
			txtSample.ForeColor = options.ForeColor;
			cmdFont = AddButton("Font", 10);
			cmdBackColour = AddButton("Background", 95);
			cmdForeColour = AddButton("Foreground", 180);
			cmdOK = AddButton("OK", 260);
			cmdCancel = AddButton("Cancel", 340);
			// With DialogResult set, clicking these buttons closes a modal ShowDialog and returns
			// that result.
			cmdOK.DialogResult = DialogResult.OK;
			cmdCancel.DialogResult = DialogResult.Cancel;
			AcceptButton = cmdOK;
			CancelButton = cmdCancel;
			Controls.Add(txtSample);

			cmdFont.Click += delegate
			{
				using (FontDialog dialog = new FontDialog())
				{
					dialog.Font = txtSample.Font;
					if (dialog.ShowDialog(this) == DialogResult.OK)
						txtSample.Font = dialog.Font;
				}
			};
			cmdBackColour.Click += delegate { txtSample.BackColor = PickColour(txtSample.BackColor); };
			cmdForeColour.Click += delegate { txtSample.ForeColor = PickColour(txtSample.ForeColor); };
			cmdOK.Click += delegate
			{
				_options.FontName = txtSample.Font.Name;
				_options.FontSize = txtSample.Font.Size;
				_options.BackColor = txtSample.BackColor;
				_options.ForeColor = txtSample.ForeColor;
			};
		}

		private Button AddButton(string text, int left)
		{
			Button button = new Button();
			button.Text = text;
			// All buttons share one row at y 262, below the sample box, which ends at 10 + 240 =
			// 250.
			button.SetBounds(left, 262, 75, 23);
			Controls.Add(button);
			return button;
		}

		private Color PickColour(Color colour)
		{
			using (ColorDialog dialog = new ColorDialog())
			{
				dialog.Color = colour;
				// If the dialog is cancelled, the colour passed in is returned unchanged.
				return dialog.ShowDialog(this) == DialogResult.OK ? dialog.Color : colour;
			}
		}
	}
}
