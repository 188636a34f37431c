/*
 * Builds the pick-list command "PickListCancel" for one report instance, sending a button name
 * after the InstanceId element.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "PickListCancel".
	/// </summary>
	public class PickListCancelCommand : PickListCommand
	{
		private readonly string m_buttonName;

		public PickListCancelCommand(string buttonName) : base()
		{
			this.m_sCommandId = "PickListCancel";
			this.m_buttonName = buttonName;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			// A null button name leaves the element empty, since the escape returns null and
			// nothing is appended.
			buffer.Append("<button_name>").Append(SecurityElement.Escape(m_buttonName)).Append("</button_name>");
		}
	}
}
