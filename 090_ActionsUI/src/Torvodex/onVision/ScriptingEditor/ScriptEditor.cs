using System;
using System.Windows.Forms;

namespace Torvodex.onVision.ScriptingEditor
{
	/// <summary>Asks the host whether the script may be changed now.</summary>
	public delegate bool CanEditDelegate();

	/// <summary>Hands an editor command (the shortcut's key data) to the host.</summary>
	public delegate void CommandDelegate(Keys command);

	/// <summary>
	/// The script editor the host embeds: a text area whose mouse and key events go to the host;
	/// typing is refused while the host answers OnCanEdit with false, and Ctrl shortcuts are handed
	/// on as commands.
	/// </summary>
	public class ScriptEditor : UserControl
	{
		private readonly RichTextBox _text = new RichTextBox();

		public event MouseEventHandler EditorMouseDown;
		public event KeyEventHandler EditorKeyDown;
		public event CanEditDelegate OnCanEdit;
		public event CommandDelegate OnCommand;

		public ScriptEditor()
		{
			_text.Dock = DockStyle.Fill;
			_text.AcceptsTab = true;
			_text.WordWrap = false;
			_text.MouseDown += new MouseEventHandler(OnTextMouseDown);
			_text.KeyDown += new KeyEventHandler(OnTextKeyDown);
			_text.KeyPress += new KeyPressEventHandler(OnTextKeyPress);
			Controls.Add(_text);
		}

		public string Script
		{
			get { return _text.Text; }
			set { _text.Text = value; }
		}

		/// <summary>The host closes the editor: its text is dropped.</summary>
		public void OnDestroy()
		{
			_text.Clear();
		}

		private bool CanEdit()
		{
			return OnCanEdit == null || OnCanEdit();
		}

		private void OnTextMouseDown(object sender, MouseEventArgs e)
		{
			if (EditorMouseDown != null)
				EditorMouseDown(this, e);
		}

		private void OnTextKeyDown(object sender, KeyEventArgs e)
		{
			if (EditorKeyDown != null)
				EditorKeyDown(this, e);
			if (e.Handled)
				return;
			if (e.Control && e.KeyCode != Keys.ControlKey && OnCommand != null)
			{
				OnCommand(e.KeyData);
			}
			else if ((e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back) && !CanEdit())
			{
				e.SuppressKeyPress = true;
			}
		}

		private void OnTextKeyPress(object sender, KeyPressEventArgs e)
		{
			if (!CanEdit())
				e.Handled = true;
		}
	}
}
