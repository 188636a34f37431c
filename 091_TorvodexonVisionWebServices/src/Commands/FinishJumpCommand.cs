using System;
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>Summary description for FinishJumpCommand.</summary>
	public class FinishJumpCommand : InstanceDependantCommand
	{
		/// <summary>
		/// Constructor for FinishJump command. Normally specified buttonName and index here, according to values in side navigation contained in the ExecutionResult of a press_button command invoked before.
		/// </summary>
		/// <param name="buttonName"></param>
		/// <param name="index"></param>
		public FinishJumpCommand(string buttonName, string index) : base()
		{
			this.m_sCommandId = "FinishJump";
			this.m_sButtonName = buttonName;
			this.m_sIndex = index;
		}

		private readonly string m_sButtonName = String.Empty;
		private readonly string m_sIndex = String.Empty;

		/// <summary>
		/// WriteParameters
		/// </summary>
		/// <param name="buffer">The buffer</param>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			// buttonName and index are both XML-escaped; index is sent as text, not parsed as a
			// number.
			base.OnWriteParametersNodeChildren (ref buffer);
			buffer.Append(@"<button_name>");
			buffer.Append(System.Security.SecurityElement.Escape(this.m_sButtonName));
			buffer.Append(@"</button_name>");
			buffer.Append(@"<index>");
			buffer.Append(System.Security.SecurityElement.Escape(this.m_sIndex));
			buffer.Append(@"</index>");
		}
	}
}
