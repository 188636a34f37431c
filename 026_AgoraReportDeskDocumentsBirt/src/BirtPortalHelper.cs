/*
 * Builds the query-string fragments that point the portal at a node, one to display it and one
 * numbered tree reference. Both carry the node's ID, and the handler reports that it needs no
 * helper panel.
 */
using System;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Birt.Forms;

namespace Agora.ReportDesk.Documents.Birt
{
    public class BirtPortalHelper : ReportDeskPortalHelperHandler
    {
        #region Implements ReportDeskPortalHelperHandler

        public string GetPortalURLAddition(ReportDeskNode node)
        {
            return "&DisplayID=" + node.NodeID;
        }

        public string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index)
        {
            // The index is placed straight after the key, so index 2 and node ID 57 give
            // "&TreeNodeID2=57". Each tree level can then get its own key.
            return "&TreeNodeID" + index + "=" + node.NodeID;
        }

        public bool GetRequiresPortalHelperPanel()
        {
            return false;
        }

        public event PortalPropertiesChangedHandler PortalPropertiesChanged;
        
        public Panel GetPortalHelperPanel()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public string GetPortalHelperTitle()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        #endregion
    }
}
