/*
 * Translates the Actions action-type and action-holder enums into their SpreadsheetDialogs
 * counterparts, and lets a caller that holds only a native spreadsheet callback open the actions
 * menu. CActionsMenuWrapper keeps the callback pointer and builds a new ActionsMenuContainer for
 * every ShowMenu call. That container carries the per-call token, so one wrapper can serve many
 * menus with different tokens.
 */
using ActionTypes = Torvodex.onVision.SpreadsheetDialogs.Actions.ActionTypes;
using ActionHolders = Torvodex.onVision.SpreadsheetDialogs.Actions.ActionHolders;

namespace ActionsUI
{
	internal class CActionsWrapper
	{
		/// <summary>
		/// E_DATASET is tested before the switch and every other value goes through the switch. Any
		/// value without a case, such as an out-of-range cast, yields ACTIONTYPE_NONE.
		/// </summary>
		public static ActionTypes ConvertData(Actions.ActionTypes.Enum type)
		{
			ActionTypes actionTypes;
			if (type == Actions.ActionTypes.Enum.E_DATASET)
			{
				actionTypes = ActionTypes.ACTIONTYPE_DATASET;
			}
			else
			{
				switch (type)
				{
					case Actions.ActionTypes.Enum.E_FORMULA:
						actionTypes = ActionTypes.ACTIONTYPE_FORMULA;
						break;
					case Actions.ActionTypes.Enum.E_SCRIPT:
						actionTypes = ActionTypes.ACTIONTYPE_SCRIPT;
						break;
					case Actions.ActionTypes.Enum.E_REPORT:
						actionTypes = ActionTypes.ACTIONTYPE_REPORT;
						break;
					case Actions.ActionTypes.Enum.E_IMAGEFILE:
						actionTypes = ActionTypes.ACTIONTYPE_IMAGEFILE;
						break;
					case Actions.ActionTypes.Enum.E_MACRO:
						actionTypes = ActionTypes.ACTIONTYPE_MACRO;
						break;
					case Actions.ActionTypes.Enum.E_FORMAT:
						actionTypes = ActionTypes.ACTIONTYPE_FORMAT;
						break;
					case Actions.ActionTypes.Enum.E_WEBMENU:
						actionTypes = ActionTypes.ACTIONTYPE_WEBMENU;
						break;
					default:
						actionTypes = ActionTypes.ACTIONTYPE_NONE;
						break;
				}
			}
			return actionTypes;
		}

		/// <summary>
		/// Checks the four known holders in turn; anything else, including values outside the enum,
		/// becomes ACTIONHOLDER_NONE.
		/// </summary>
		public static ActionHolders ConvertData(Actions.ActionHolders.Enum holder)
		{
			ActionHolders actionHolders;
			if (holder == Actions.ActionHolders.Enum.E_OUTSIDE)
			{
				actionHolders = ActionHolders.ACTIONHOLDER_OUTSIDE;
			}
			else
			{
				if (holder == Actions.ActionHolders.Enum.E_DIMENSION)
				{
					actionHolders = ActionHolders.ACTIONHOLDER_DIMENSION;
				}
				else
				{
					if (holder == Actions.ActionHolders.Enum.E_WRRANGE)
					{
						actionHolders = ActionHolders.ACTIONHOLDER_WRRANGE;
					}
					else
					{
						if (holder == Actions.ActionHolders.Enum.E_JOIN)
						{
							actionHolders = ActionHolders.ACTIONHOLDER_JOIN;
						}
						else
						{
							actionHolders = ActionHolders.ACTIONHOLDER_NONE;
						}
					}
				}
			}
			return actionHolders;
		}
	}

	internal unsafe class CActionsMenuWrapper
	{
		private ISpreadsheetCallback* m_pCallback;

		public CActionsMenuWrapper(ISpreadsheetCallback* pCallback)
		{
			m_pCallback = pCallback;
		}

		/// <summary>
		/// The token travels with the container, not with the wrapper.
		/// </summary>
		public void ShowMenu(string items, int x, int y, int token)
		{
			new ActionsMenuContainer(m_pCallback, token).ShowMenu(items, x, y);
		}
	}
}
