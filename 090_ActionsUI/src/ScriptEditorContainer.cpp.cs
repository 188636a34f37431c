/*
 * Binds a ScriptEditor to a native script callback. The constructor attaches four handlers to the
 * editor's events, and Destroy detaches them, hides and disposes the editor, then clears both
 * references; after that the container must not be used.
 */
using System;
using System.Windows.Forms;
using Torvodex.onVision.ScriptingEditor;

internal unsafe partial class ScriptEditorContainer
{
	private ScriptEditor m_pEditor;
	private IScriptCallback* m_pCallback;

	public ScriptEditorContainer(ScriptEditor pEditor, IScriptCallback* pCallback)
	{
		m_pEditor = pEditor;
		m_pCallback = pCallback;
		m_pEditor.EditorMouseDown += new MouseEventHandler(OnMouseDown);
		m_pEditor.EditorKeyDown += new KeyEventHandler(OnKeyDown);

		m_pEditor.OnCanEdit += new CanEditDelegate(OnCanEdit);
		m_pEditor.OnCommand += new CommandDelegate(OnCommand);
	}

	public ScriptEditor GetEditor()
	{
		return m_pEditor;
	}

	public void Destroy()
	{
		m_pEditor.OnDestroy();
		m_pEditor.Visible = false;
		// A new delegate instance still removes the earlier one, since delegates compare by target
		// and method.
		m_pEditor.EditorMouseDown -= new MouseEventHandler(OnMouseDown);
		m_pEditor.EditorKeyDown -= new KeyEventHandler(OnKeyDown);

		m_pEditor.OnCanEdit -= new CanEditDelegate(OnCanEdit);
		m_pEditor.OnCommand -= new CommandDelegate(OnCommand);
		IDisposable disposable = m_pEditor;
		if (disposable != null)
		{
			disposable.Dispose();
		}
		m_pEditor = null;
		m_pCallback = null;
	}
}
