/*
 * Forwards the script editor's mouse, key, can-edit and command events to the native callback,
 * passing buttons, key data and commands as int.
 */
using System.Windows.Forms;

internal unsafe partial class ScriptEditorContainer
{
	private void OnMouseDown(object sender, MouseEventArgs e)
	{
		m_pCallback->OnMouseDown(e.X, e.Y, (int)e.Button);
	}

	private void OnKeyDown(object sender, KeyEventArgs e)
	{
		m_pCallback->OnKeyDown((int)e.KeyData);
	}

	private bool OnCanEdit()
	{
		return m_pCallback->CanEdit();
	}

	private void OnCommand(Keys command)
	{
		m_pCallback->OnCommand((int)command);
	}
}
