using Torvodex.onVision.SpreadsheetDialogs.Actions;

namespace ActionsUI
{
	internal unsafe partial class ActionsMenuContainer
	{
		/// <summary>Tells the engine which entry of the menu with this token was chosen (-1: none).</summary>
		private void OnMenuClosed(object sender, JumpMenuClosedEventArgs e)
		{
			m_pCallback->OnJumpMenuClosed(m_iToken, e.SelectedIndex);
		}
	}
}
