/*
 * Builds the engine command "ButtonClick" for one report instance. The four values given to the
 * constructor are written into the parameters in constructor order, after the InstanceId element.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "ButtonClick".
	/// </summary>
	public class ButtonClickCommand : InstanceDependantCommand
	{
		private readonly string m_buttonName;
		private readonly string m_mouseButton;
		/// <summary>
		/// Unlike the string fields, this is appended as a plain number with no escaping, so 2
		/// becomes &lt;button_mode&gt;2&lt;/button_mode&gt;.
		/// </summary>
		private readonly int m_buttonMode;
		private readonly string m_writebackCell;

		public ButtonClickCommand(string buttonName, string mouseButton, int buttonMode, string writebackCell) : base()
		{
			this.m_sCommandId = "ButtonClick";
			this.m_buttonName = buttonName;
			this.m_mouseButton = mouseButton;
			this.m_buttonMode = buttonMode;
			this.m_writebackCell = writebackCell;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			// Calling the base first puts InstanceId ahead of the button elements inside the
			// parameters element.
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<button_name>").Append(SecurityElement.Escape(m_buttonName)).Append("</button_name>");
			buffer.Append("<mouse_button>").Append(SecurityElement.Escape(m_mouseButton)).Append("</mouse_button>");
			buffer.Append("<button_mode>").Append(m_buttonMode).Append("</button_mode>");
			buffer.Append("<writeback_cell>").Append(SecurityElement.Escape(m_writebackCell)).Append("</writeback_cell>");
		}
	}
}
