/*
 * Asks the server to deselect one pick list element by name for a given button, sending
 * button_name and element_name and returning the raw response XML from Execute.
 */
#region Using directives.

using System;
using System.Security;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class PickListDeSelectElementByNameCommand : PickListCommand
	{
		string m_strButtonName = string.Empty;
		string m_strElementName = string.Empty;
	
		/// <summary>
		/// The element name is entity-encoded here, ampersand first so later entities are not
		/// re-encoded: a&lt;b&amp;c becomes a&amp;lt;b&amp;amp;c. A null name throws at this point.
		/// </summary>
		public PickListDeSelectElementByNameCommand(string buttonName, string elementName) : base()
		{
			this.m_strButtonName = buttonName;
			// substitute '<', '>' and '&'
			this.m_strElementName = elementName.Replace("&", "&amp;").Replace("<","&lt;").Replace(">","&gt;").Replace("\"","&quot;");
			this.m_sCommandId    = "PickListDeSelectElementByName";
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			buffer.Append("<button_name>");
			buffer.Append(SecurityElement.Escape(m_strButtonName));
			buffer.Append("</button_name>");

			buffer.Append("<element_name>");
			// Appended as is, since the constructor already encoded it; escaping again would turn
			// &amp; into &amp;amp;.
			buffer.Append(m_strElementName);
			buffer.Append("</element_name>");
		}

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
