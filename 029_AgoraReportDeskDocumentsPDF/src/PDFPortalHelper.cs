/*
 * Gives the portal the query-string parts that lead back to PDFDocumentHandler: TreeDisplayID for
 * tree links and DisplayID for display links, each set to the node ID. It asks for no helper
 * panel, so the title and the panel are null.
 */
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;
using ReportDeskDataLib=Agora.ReportDesk.Data.ReportDeskData;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.PDF 
{	
	public sealed class PDFPortalHelper : ReportDeskPortalHelperHandler 
	{
		#region Properties Changed Security

		public event PortalPropertiesChangedHandler PortalPropertiesChanged;

		private void FirePropertiesChanged() 
		{
			// The null check means the event is raised only when it has subscribers.
			if (PortalPropertiesChanged != null) 
			{
				PortalPropertiesChanged();
			}
		}
		#endregion

		#region Interface Members

		public string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index) 
		{
			// For node 42 this gives "&TreeDisplayID=42".
			return "&TreeDisplayID=" + node.NodeID;
		}
		
		public string GetPortalURLAddition(ReportDeskNode node) 
		{
			return "&DisplayID=" + node.NodeID;
		}

		public bool GetRequiresPortalHelperPanel() 
		{
			return false;
		}

		public string GetPortalHelperTitle() 
		{
			return null;
		}

		public Panel GetPortalHelperPanel() 
		{
			return null;
		}
		#endregion
	}
}
