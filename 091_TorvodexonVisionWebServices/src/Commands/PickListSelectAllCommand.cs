/*
 * Asks the server to select every element of the pick list behind one button, sending the escaped
 * button name and returning the response XML.
 */
#region Using directives.

using System;
using System.Security;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class PickListSelectAllCommand : PickListCommand
	{
		string m_strButtonName = string.Empty;
	
		public PickListSelectAllCommand(string buttonName) : base()
		{
			this.m_strButtonName = buttonName;
			this.m_sCommandId    = "PickListSelectAll";
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			buffer.Append("<button_name>");
			buffer.Append(SecurityElement.Escape(m_strButtonName));
			buffer.Append("</button_name>");
		}

		/// <summary>
		/// On an exception result stays empty rather than null and the error is added to Result;
		/// the current Status is returned either way.
		/// </summary>
		public CommandStatus Execute (out String result)
		{
			result = string.Empty; 

			try
			{
				String resultXML;
				base.Execute(out resultXML);
				result = resultXML;
			} 
			catch(Exception exc)
			{
				this.Result.AddError(exc);				
			}

			return Status;
		}
	}
}
