/*
 * Requests a report render, carrying render info plus an optional last cell and direction; the
 * one-argument constructor leaves the last two empty, so they are sent as empty elements.
 */
#region Using directives.

using System.Security;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class RenderReportCommand : InstanceDependantCommand
	{
		private string m_sRenderInfo = string.Empty;
		private string m_sLastCell = string.Empty;
		private string m_sDirection = string.Empty;

		public RenderReportCommand(string sRenderInfo) 
			: base()
		{
			this.m_sCommandId = "RenderReport";
			this.m_sRenderInfo = sRenderInfo;
			this.m_sLastCell = string.Empty;
			this.m_sDirection = string.Empty;
		}

		public RenderReportCommand(string sRenderInfo, string sLastCell, string sDirection) 
			: base()
		{
			this.m_sCommandId = "RenderReport";
			this.m_sRenderInfo = sRenderInfo;
			this.m_sLastCell = sLastCell;
			this.m_sDirection = sDirection;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			buffer.Append("<RenderInfo>");
			// Render info is inserted without escaping, so any markup it holds becomes part of the
			// parameter XML; the other two values are escaped.
			buffer.Append(this.m_sRenderInfo);
			buffer.Append("</RenderInfo>");

			buffer.Append("<LastCell>");
			buffer.Append(SecurityElement.Escape(this.m_sLastCell));
			buffer.Append("</LastCell>");

			buffer.Append("<Direction>");
			buffer.Append(SecurityElement.Escape(this.m_sDirection));
			buffer.Append("</Direction>");
		}
	}
}
