using System;
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
	///<summary>Summary description for PickListSelectElementByNameCommand.</summary>
	public class PickListSelectElementByNameCommand : PickListCommand
	{
		/// <summary>
		/// Selects a element by its name.
		/// </summary>
		public PickListSelectElementByNameCommand(string buttonName, string elementName) : base()
		{
			this.m_strButtonName = buttonName;
			// The element name is entity-encoded once here and written raw later; do not escape it
			// again. A null elementName throws here.
			this.m_strElementName = elementName.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;");
			this.m_sCommandId = "PickListSelectElementByName";
		}

		private readonly string m_strButtonName = String.Empty;
		private readonly string m_strElementName = String.Empty;
		
		/// <summary>
		/// WriteParameters
		/// </summary>
		/// <param name="buffer">The buffer</param>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren (ref buffer);
			buffer.Append(@"<button_name>");
			buffer.Append(System.Security.SecurityElement.Escape(this.m_strButtonName));
			buffer.Append(@"</button_name>");
			buffer.Append(@"<element_name>");
			// Already encoded in the constructor, so no SecurityElement.Escape here.
			buffer.Append(this.m_strElementName);
			buffer.Append(@"</element_name>");
		}

		/// <summary>
		/// Executes the command on the server.
		/// </summary>
		/// <returns>The status of the execution</returns>
		public CommandStatus Execute(out string result) 
		{
			result = String.Empty;
			
			try 
			{
				string buffer = String.Empty;
				base.Execute(out buffer);
				result = buffer;
			}
			catch (System.Exception ex) 
			{
				this.Result.AddError(ex);
			}

			return this.Status;
		}
	}
}
