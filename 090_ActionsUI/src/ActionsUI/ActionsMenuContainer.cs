/*
 * Keeps a native spreadsheet callback pointer and a token, and on each ShowMenu call builds a new
 * ActionsMenu, attaches OnMenuClosed to its Closed event, then shows it at x, y.
 */
using System;
using Torvodex.onVision.SpreadsheetDialogs.Actions;

namespace ActionsUI
{
	internal unsafe partial class ActionsMenuContainer
	{
		private ISpreadsheetCallback* m_pCallback;
		private int m_iToken;

		public ActionsMenuContainer(ISpreadsheetCallback* pCallback, int token)
		{
			m_pCallback = pCallback;
			m_iToken = token;
		}

		public void ShowMenu(string items, int x, int y)
		{
			ActionsMenu actionsMenu = new ActionsMenu();
			actionsMenu.Closed += new EventHandler<JumpMenuClosedEventArgs>(OnMenuClosed);
			actionsMenu.Show(items, x, y);
		}
	}
}
