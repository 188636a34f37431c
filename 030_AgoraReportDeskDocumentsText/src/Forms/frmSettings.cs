/*
 * Edits the handler's publishing font and colours on a panel that the handler takes through
 * getSettingsPanel. Each colour is held only in its button's BackColor, and the colour properties
 * read it from there. User edits raise the handler's settings-changed event. setSettings sets
 * _loading so that filling the controls does not raise it. checkSettings is a separate validation
 * step over the values read through the properties.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Text.Forms
{
	/// <summary>
	/// The text handler's settings panel: the font and colours that text documents are published
	/// with. Every change tells the handler that its settings changed.
	/// </summary>
	public class frmSettings : Form
	{
		private TextDocumentHandler _handler;
		private Panel pnlSettings;
		private TextBox txtFontName;
		private NumericUpDown numFontSize;
		private Button cmdBackColour;
		private Button cmdForeColour;
		/// <summary>
		/// True only inside setSettings, where it stops control events from counting as user
		/// changes.
		/// </summary>
		private bool _loading;

		public frmSettings(TextDocumentHandler handler)
		{
			_handler = handler;
			pnlSettings = new Panel();
			pnlSettings.Dock = DockStyle.Fill;
			txtFontName = new TextBox();
			txtFontName.SetBounds(100, 10, 150, 20);
			numFontSize = new NumericUpDown();
			numFontSize.SetBounds(100, 40, 60, 20);
			// Minimum stays at the default of 0, so setSettings with a size outside 0 to 1000
			// throws from NumericUpDown.Value.
			numFontSize.Maximum = 1000;
			cmdBackColour = new Button();
			cmdBackColour.SetBounds(100, 70, 60, 23);
			cmdForeColour = new Button();
			cmdForeColour.SetBounds(100, 100, 60, 23);
			AddRow("Font", txtFontName);
			AddRow("Font Size", numFontSize);
			AddRow("Background", cmdBackColour);
			AddRow("Foreground", cmdForeColour);
			Controls.Add(pnlSettings);

			txtFontName.TextChanged += delegate { Changed(); };
			numFontSize.ValueChanged += delegate { Changed(); };
			cmdBackColour.Click += delegate { PickColour(cmdBackColour); };
			cmdForeColour.Click += delegate { PickColour(cmdForeColour); };
		}

		private void AddRow(string label, Control control)
		{
			Label l = new Label();
			l.Text = label;
			// Each label takes its control's Top, so a control's bounds must be set before AddRow
			// is called for it.
			l.SetBounds(10, control.Top, 85, 20);
			pnlSettings.Controls.Add(l);
			pnlSettings.Controls.Add(control);
		}

		private void PickColour(Button button)
		{
			using (ColorDialog dialog = new ColorDialog())
			{
				dialog.Color = button.BackColor;
				// Cancelling the dialog keeps the old colour and raises no change.
				if (dialog.ShowDialog(this) == DialogResult.OK)
				{
					button.BackColor = dialog.Color;
					Changed();
				}
			}
		}

		private void Changed()
		{
			if (!_loading)
				_handler.fireInternalSettingsChangedEvent();
		}

		public string FontName { get { return txtFontName.Text; } }
		public int FontSize { get { return (int)numFontSize.Value; } }
		public Color BackgroundColour { get { return cmdBackColour.BackColor; } }
		public Color ForegroundColour { get { return cmdForeColour.BackColor; } }

		public Panel getSettingsPanel()
		{
			return pnlSettings;
		}

		public void setSettings(string fontName, int fontSize, Color backColour, Color foreColour)
		{
			_loading = true;
			txtFontName.Text = fontName;
			numFontSize.Value = fontSize;
			cmdBackColour.BackColor = backColour;
			cmdForeColour.BackColor = foreColour;
			_loading = false;
		}

		/// <summary>Refuses settings that can't be published.</summary>
		public void checkSettings()
		{
			if (FontName.Trim().Length == 0)
				throw new Exception("A font must be given.");
			// The spinner allows 0, so this check is what rejects a zero size. A font name of only
			// spaces is rejected by the check above.
			if (FontSize <= 0)
				throw new Exception("The font size must be greater than 0.");
		}
	}
}
