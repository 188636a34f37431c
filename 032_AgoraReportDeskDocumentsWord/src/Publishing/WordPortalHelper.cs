/*
 * Builds the query-string fragments a portal link needs for Word tree nodes, choosing parameters
 * by node type. Plain and archived documents are identified by their NodeID. The archives folder
 * and published documents are identified by Link2ID plus the node type. Any other type yields an
 * empty string. No helper panel or title is offered, and subscribers can be told through an event
 * when portal properties change.
 */
using System;
using System.Windows.Forms;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.Word.Publishing
{
    public class WordPortalHelper : ReportDeskPortalHelperHandler
    {
        public WordPortalHelper()
        {
        }

        #region IReportDeskPortalHelper Members

        /// <summary>
        /// The index is appended to each parameter name. For example, a document node with NodeID
        /// 15 at index 2 gives &amp;TreeNodeID2=15.
        /// </summary>
        public string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index)
        {
            WordNodeTypes mNodeType = (WordNodeTypes)node.NodeType;

            switch (mNodeType)
            {
                case WordNodeTypes.WordDocument:
                case WordNodeTypes.RichTextDocument:
                case WordNodeTypes.ArchivedWordDocument:
                case WordNodeTypes.ArchivedRichTextDocument:
                    return "&TreeNodeID" + index + "=" + node.NodeID;
                case WordNodeTypes.Archives:
                case WordNodeTypes.PublishedWordDocument:
                case WordNodeTypes.PublishedRichTextDocument:
                    return "&TreeRMP" + index + "=" + node.Link2ID + "&Type" + index + "=" + node.NodeType;
                default:
                    return "";
            }
        }

        /// <summary>
        /// Uses the same split by type as the tree variant, but with parameter names that carry no
        /// index.
        /// </summary>
        public string GetPortalURLAddition(ReportDeskNode node)
        {
            WordNodeTypes mNodeType = (WordNodeTypes)node.NodeType;

            switch (mNodeType)
            {
                case WordNodeTypes.WordDocument:
                case WordNodeTypes.RichTextDocument:
                case WordNodeTypes.ArchivedWordDocument:
                case WordNodeTypes.ArchivedRichTextDocument:
                    return "&NodeID=" + node.NodeID;
                case WordNodeTypes.Archives:
                case WordNodeTypes.PublishedWordDocument:
                case WordNodeTypes.PublishedRichTextDocument:
                    return "&RMP=" + node.Link2ID + "&Type=" + node.NodeType;
                default:
                    return "";
            }
        }

        public string GetPortalHelperTitle()
        {
            return null;
        }

        public event PortalPropertiesChangedHandler PortalPropertiesChanged;

        protected void FirePropertiesChanged()
        {
            // The null check makes raising the event do nothing when nobody has subscribed.
            if (PortalPropertiesChanged != null)
                PortalPropertiesChanged();
        }

        public bool GetRequiresPortalHelperPanel()
        {
            return false;
        }

        public Panel GetPortalHelperPanel()
        {
            return null;
        }

        #endregion
    }
}
