/*
 * Defines the portal helper contract and the built-in folder handler. The folder has category
 * 100000 and no extensions, and it shows in the portal only when it has children. It acts as its
 * own portal helper: it writes each tree level's node ID into the URL as FolderNodeID{index} and
 * reads the same parameter back to find the node.
 */
using System;
using System.Reflection;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Specialized;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.Common.Base;

namespace Agora.ReportDesk.Documents
{
    public delegate void PortalPropertiesChangedHandler();
    /// <summary>
    /// Hooks a document handler can expose through GetPortalHelperHandler to add URL parts and an
    /// optional helper panel to the portal.
    /// </summary>
    public interface ReportDeskPortalHelperHandler
    {
        event PortalPropertiesChangedHandler PortalPropertiesChanged;

        string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index);
        string GetPortalURLAddition(ReportDeskNode node);
        bool GetRequiresPortalHelperPanel();
        Panel GetPortalHelperPanel();
        string GetPortalHelperTitle();
    }

    public sealed class ReportDeskFolder : ReportDeskBaseDocument, ReportDeskPortalHelperHandler
    {
        private enum ImageIndex : int
        {
            Open = 0, Closed
        }

        /// <summary>
        /// ReportDeskDocuments.getDocument(int) also checks this value before falling back to the
        /// default document.
        /// </summary>
        public const int CATEGORY = 100000;

        public const string FolderOpenKey = "Base Folder Open";
        public const string FolderClosedKey = "Base Folder Closed";
        public ReportDeskFolder() : base(CATEGORY, "") { }

        /// <summary>
        /// Builds the icon from the embedded closed-folder resource on each call, whatever node is
        /// passed, and picks the Xp16 style.
        /// </summary>
        public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
        {
            return new CommonIconManager(GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Icons.Default Folder Closed.ico")).FindIcon(CommonIconStyle.Xp16);
        }

        /// <summary>
        /// With no extensions this always gives "100000_".
        /// </summary>
        public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
        {
            return CATEGORY + "_" + FileExtensions;
        }
        /// <summary>
        /// Only folders with at least one child node appear in the portal.
        /// </summary>
        public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
        {
            return ReportDeskData.NodeHasChildren(node.NodeID, user);
        }
        /// <summary>
        /// New items may be added only where the user holds CanCreate access on this folder.
        /// </summary>
        public override bool GetIsAppendable(ReportDeskNode node, ReportDeskUser user)
        {
            return ReportDeskData.HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanCreate);
        }
        public override string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
        {
            return "";
        }
        public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
        {
            if (expanded)
                return @"Images/DocumentBased/Default/DefaultFolderOpen.gif";
            else
                return @"Images/DocumentBased/Default/DefaultFolderClosed.gif";
        }
        /// <summary>
        /// Reads the parameter that GetPortalTreeReferenceURLPart wrote for the same index and
        /// loads that node in read mode as a folder. For example, index 2 reads FolderNodeID2, and
        /// a value of "57" loads node 57, while a missing value or "5x" throws.
        /// </summary>
        public override ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
        {
            string nodeID = queryString["FolderNodeID" + index];
            if (nodeID == null)
                throw new Exception("Missing Node ID information");

            int nodeIDInt = 0;
            if (!int.TryParse(nodeID, out nodeIDInt))
                throw new Exception("Folder Node ID Was Not A Valid Integer");
            return ReportDeskData.GetNode(nodeIDInt, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);
        }
        /// <summary>
        /// The folder itself serves as the helper, so the URL methods below supply its portal
        /// behaviour.
        /// </summary>
        public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user) { return this; }

        #region ReportDeskPortalHelperHandler Members

        public event PortalPropertiesChangedHandler PortalPropertiesChanged;

        private void FirePortalPropertiesChangedEvent()
        {
            if (PortalPropertiesChanged != null)
                PortalPropertiesChanged();
        }

        /// <summary>
        /// For example, index 2 and node ID 57 give "&amp;FolderNodeID2=57", which
        /// GetPortalTreeNode parses back.
        /// </summary>
        public string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index)
        {
            return "&FolderNodeID" + index + "=" + node.NodeID;
        }
        public string GetPortalURLAddition(ReportDeskNode node) { return ""; }

        /// <summary>
        /// There is no helper panel, so GetPortalHelperPanel returns null and the title is empty.
        /// </summary>
        public bool GetRequiresPortalHelperPanel() { return false; }
        public Panel GetPortalHelperPanel() { return null; }
        public string GetPortalHelperTitle() { return ""; }

        #endregion
        

        public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }
    }
}
