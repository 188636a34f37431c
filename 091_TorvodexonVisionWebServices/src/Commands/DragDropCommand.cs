/*
 * Builds the engine command "DragDrop" for one report instance, sending a source and a target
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
	/// Engine command "DragDrop".
	/// </summary>
	public class DragDropCommand : InstanceDependantCommand
	{
		private readonly string m_from;
		private readonly string m_to;

		/// <summary>
		/// The @ prefix lets the C# keyword from serve as a parameter name. Both values are stored
		/// as given and escaped only when the document is written, where a null value gives an
		/// empty element.
		/// </summary>
		public DragDropCommand(string @from, string to) : base()
		{
			this.m_sCommandId = "DragDrop";
			this.m_from = @from;
			this.m_to = to;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<from>").Append(SecurityElement.Escape(m_from)).Append("</from>");
			buffer.Append("<to>").Append(SecurityElement.Escape(m_to)).Append("</to>");
		}
	}
}
