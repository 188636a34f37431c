/*
 * Asks the server to sort a pick list: the constructor takes the button name, an
 * ascending/descending flag and the sort key, and Execute returns the server's response XML with
 * the elements.
 */
#region Using directives.

using System;
using System.Security;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class PickListSortCommand : PickListCommand
	{
		string m_strButtonName = string.Empty;
		string m_strAscDesc    = string.Empty;
		string m_strSortBy    = string.Empty;

		public PickListSortCommand(string buttonName, string ascendingDescending, string sortBy) : base()
		{
			this.m_strButtonName = buttonName;
			this.m_strAscDesc    = ascendingDescending;
			this.m_strSortBy	= sortBy;
			this.m_sCommandId    = "PickListSort";
		}

		/// <summary>
		/// The flag and key are sent as strings without checks, escaped, in the order button_name,
		/// ascending, sort_by after the base children.
		/// </summary>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);			
			
			buffer.Append("<button_name>");
			buffer.Append(SecurityElement.Escape(m_strButtonName));
			buffer.Append("</button_name>");
			
			buffer.Append("<ascending>");
			buffer.Append(SecurityElement.Escape(m_strAscDesc));
			buffer.Append("</ascending>");

			buffer.Append("<sort_by>");
			buffer.Append(SecurityElement.Escape(m_strSortBy));
			buffer.Append("</sort_by>");
		}

		/// <summary>
		/// elements starts empty so a failed call still hands back a non-null string; the exception
		/// is recorded in Result.
		/// </summary>
		public CommandStatus Execute (out String elements)
		{
			elements = String.Empty; 

			try
			{
				String resultXML;
				base.Execute(out resultXML);
				elements = resultXML;
			} 
			catch(Exception exc)
			{
				this.Result.AddError(exc);				
			}

			return Status;
		}
	}
}
