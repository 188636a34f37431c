/*
 * Fetches the levels of a member list: the list id is sent in list_definition and Execute parses
 * the response into a Levels object.
 */
#region Using directives.

using System;
using System.Text;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.PropertyBags.ElementBrowser;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class SelectMemberGetLevels : InstanceDependantCommand
	{
		private string m_sListId = null;
		
		public SelectMemberGetLevels(string listId) : base()
		{
			this.m_sCommandId = "SelectMember_GetLevels";
			this.m_sListId = listId;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			buffer.Append("<list_definition>");
			// The id is appended unescaped, so it is sent as raw XML content.
			buffer.Append(this.m_sListId);
			buffer.Append("</list_definition>");
		}

		public CommandStatus Execute (out Levels levels)
		{
			levels = null;

			try
			{
				String response = string.Empty;
				base.Execute(out response);
				// A response that fails to parse throws here; levels stays null and the error goes
				// to Result.
				levels = XmlObject.Load<Levels>(response);
			} 
			catch(Exception exc)
			{
				this.Result.AddError(exc);				
			}

			return this.Status;
		}
	}
}
