/*
 * Sends the PickListSetPickedElementsInToList command, appending the button name after the
 * parameters written by PickListCommand. Execute runs the base execute and passes its text result
 * through; exceptions are recorded in Result rather than thrown, and Status is returned.
 */
using Torvodex.onVision.WSDataProvider;
using System.Text;
using System;

namespace Torvodex.onVision.WebServices.Commands
{
	public class PickListSetPickedElementsInToListCommand : PickListCommand 
	{
		public PickListSetPickedElementsInToListCommand(string buttonName)
		{
			m_strButtonName=buttonName;	
			m_sCommandId = "PickListSetPickedElementsInToList";
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<button_name>");
			buffer.Append(m_strButtonName);
			buffer.Append("</button_name>");
		}

		public CommandStatus Execute( out string htmlResult)
		{
			htmlResult = string.Empty;

			try
			{
				string temp=string.Empty;
				base.Execute(out temp);
                htmlResult = temp;
			}
			catch (Exception x)
			{
				// An exception leaves htmlResult as the empty string set at the start.
				this.Result.AddError(x);
			}

			return this.Status;
		}
		private readonly string m_strButtonName=string.Empty;
	}
}
