/*
 * Code-behind for the report tree pane. On a first request with query arguments it builds the
 * report tree for the logged-in user, and later callbacks expand nodes and move the highlighted
 * selection. ReportTreeTool fills the tree, and CustomizeNode turns each loaded node into either a
 * report link or a folder that expands in the browser. The session object holds the loaded report
 * tree and the ID of the highlighted report.
 */
using System;
using Torvodex.onVision.WebServices;
using Torvodex.onVision.WebServices.Application.Classes;
using Resources;

public class Forms_ReportPane : System.Web.UI.Page
{
    /// <summary>
    /// Format string that receives a node ID; with the default, ID 42 gives
    /// "Javascript:loadReportFromTree('42',this);".
    /// </summary>
    private string m_sNavigationUrlReport = "Javascript:loadReportFromTree('{0}',this);";
    private string m_sNavigateTarget = "_self";
    private const string c_sLogMsg_PageLoadStart = "Starting Report Pane's Page Load event handler";
    private const string c_sLogMsg_PageLoadEnd = "Terminating Report Pane's Page Load event handler";
    private const string c_sLogMsg_PageLoadInitializing = "Initializing ...";
    private const string c_sLogMsg_PageLoadPopulating = "Populating ...";

    protected System.Web.UI.HtmlControls.HtmlForm ReportPane;
    protected System.Web.UI.WebControls.Label ReportTreeHeaderText;
    protected System.Web.UI.ScriptManager ScriptManager1;
    protected Syncfusion.Web.UI.WebControls.Tools.TreeView ReportTree;

    /// <summary>
    /// If the tool is started as tab pane, we have to change url and targetframe
    /// to open reports in tabs.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void Page_Load(object sender, EventArgs e)
    {
        try
        {
            TORVODEXConnector oConnector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
            RepositorySettings oRepositorySettings = oConnector.RepositorySettings;

            // Without a logged-in user the page renders no tree.
            if (!oConnector.isUserLogedIn)
            {
                return;
            }

            // Applied on every request, postbacks included, so nodes customized later in the same
            // request get the tabbed-browsing URL and target.
            if (oRepositorySettings != null && oRepositorySettings.EnableMultiTabbedBrowsing)
            {
                // added for multi tabbed browsing
                m_sNavigationUrlReport = "../report.aspx?LoadReport={0}";
                m_sNavigateTarget = "reportFrame";
            }

            if (!IsPostBack)
            {
                //Check for direct link via query string
                string strParameters = Util.GetQueryString(Request);
                int iQueryArgCount = Request.QueryString.Count;
                // The tree is built only when the page is opened with at least one query string
                // argument.
                if (iQueryArgCount > 0)
                {
                    Log.WriteDebug(c_sLogMsg_PageLoadStart);

                    if (oConnector.showTree)
                    {
                        if (ReportTree.Items.Count == 0)
                        {
                            Log.WriteDebug(c_sLogMsg_PageLoadInitializing);
                            InitializeTreeView();

                            Log.WriteDebug(c_sLogMsg_PageLoadPopulating);
                            PopulateTreeView(oConnector);
                        }

                        //load the treeview and display the reporttree area with a normal width
                        string sJavascriptForFramesetSwap = @"<script language=""javascript"">
this.parent.document.getElementById(""bottomFrameset"").cols = this.parent.reportTreeFrameWidth + ',*'; 
this.parent.document.getElementById(""rightFrameset"").cols = '9,*'; 
</script>";
                        // Registered under the key "activateTree" so the script is emitted once
                        // per page; it resizes the parent framesets to show the tree column.
                        Page.ClientScript.RegisterClientScriptBlock(GetType(), "activateTree", sJavascriptForFramesetSwap);
                        Log.WriteDebug(c_sLogMsg_PageLoadEnd);
                    }
                }
            }
        }
        catch (Exception ex)
        {
            // Errors during load are only logged, and the page is left without a tree instead of
            // failing.
            Log.WriteDebug(ex);
        }
    }
    private void InitializeTreeView()
    {
        ReportTree.ExpandOnRowClick = false;
        ReportTree.LoadingMessage = Strings.REPORTTREE_LOADING_MSG;
        ReportTreeTool.ApplyDefaultLooks(ReportTree);
        // Clicks go to the client function checkReport, and ExpandOnRowClick is off so that
        // clicking a row does not also expand it.
        ReportTree.Attributes.Add("onClick", "checkReport(this);");
    }
    private void CustomizeNode(Syncfusion.Web.UI.WebControls.Tools.TreeViewNode node, LodReportTree.Node data)
    {
        // Nodes are not selectable and carry no NavigateUrl; navigation happens through the anchor
        // placed in their text.
        node.Selectable = false;
        node.NavigateUrl = string.Empty;
        if (data.Type == LodReportTree.Node.NodeType.Link || data.Type == LodReportTree.Node.NodeType.Report
           || data.Type == LodReportTree.Node.NodeType.Snapshot)
        {
            node.IsTextHtml = true;
            // The display text is HTML-encoded, while the ID and target are inserted unchanged.
            // HighlightSelectedNode depends on the exact "<a href=" prefix produced here.
            node.Text = string.Format("<a href=\"{0}\" target=\"{1}\">{2}</a>", string.Format(m_sNavigationUrlReport, data.ID), m_sNavigateTarget, Server.HtmlEncode(data.Text));
        }
        else
        {
            // Folders and other non-report nodes expand in the browser.
            node.ExpandMode = Syncfusion.Web.UI.WebControls.Tools.TreeViewNodeExpandMode.ClientSide;
        }
    }
    private void PopulateTreeView(TORVODEXConnector oConnector)
    {
        string sRootText = oConnector.StartReport;
        if (!(string.IsNullOrEmpty(sRootText)))
        {
            // Keeps only the part after the last backslash, so a start report "Sales\Q1\Revenue"
            // becomes "Revenue"; a value without a backslash is used unchanged.
            int iPathStart = sRootText.LastIndexOf(@"\");
            if (iPathStart >= 0)
            {
                sRootText = sRootText.Substring(iPathStart + 1);
            }
        }

        ReportTreeTool.Load(ReportTree, sRootText, new ReportTreeTool.CustomizeNode(CustomizeNode));
        ReportTreeHeaderText.Text = GetReportTreeHeaderText();
        // The tooltip always shows the full root text, which matters when the header is shortened.
        ReportTreeHeaderText.ToolTip = TORVODEXSessionVariables.Instance.LodReportTree.Root.Text;
    }

    private string GetReportTreeHeaderText()
    {
        string sHeaderText = TORVODEXSessionVariables.Instance.LodReportTree.Root.Text;

        // On an iPad, text longer than 45 characters is cut to 42 plus "...", so a 50-character
        // name becomes 45 characters.
        if (Util.IsIPadDevice() && sHeaderText.Length > 45)
        {
            sHeaderText = sHeaderText.Substring(0, 42) + "...";
        }

        return sHeaderText;
    }

    protected void ReportTree_NodeExpanded(object sender, Syncfusion.Web.UI.WebControls.Tools.TreeViewNodeEventArgs args)
    {

        try
        {
            try
            {
                // Language refresh failures are ignored so that the expansion still goes ahead.
                ReportTreeTool.UpdateReportTreeLanguage(this.ReportTree);
            }
            catch (Exception ex)
            {
            }

            try
            {
                // Children are loaded once, for a node that is not yet expanded and has no items,
                // and they use the same CustomizeNode so they get the same kind of links.
                if (!(args.Node.Expanded))
                {
                    if (args.Node.Items.Count == 0)
                    {
                        ReportTreeTool.LoadChildren(args.Node, new ReportTreeTool.CustomizeNode(CustomizeNode));
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
            }
        }
        catch (Exception ex)
        {
        }
    }

    protected void ReportTree_CallbackRefresh(object sender, Syncfusion.Web.UI.WebControls.Shared.CallbackEventArgs args)
    {
        try
        {
            //the report tree must be populated otherwise there is nothing to highlight
            if (ReportTree.Items.Count == 0)
            {
                return;
            }

            var oLodReportTree = TORVODEXSessionVariables.Instance.LodReportTree;

            try
            {
                ReportTreeTool.UpdateReportTreeLanguage(this.ReportTree);
            }
            catch (Exception ex)
            {
            }

            try
            {
                string sTreeCallBackArgument = args.CallbackArgument;
                try
                {
                    // A parseable GUID is normalized to the lowercase hyphenated form, so
                    // "{ABC...}" and the plain form find the same node; any other text is used as
                    // it is.
                    sTreeCallBackArgument = new Guid(sTreeCallBackArgument).ToString();
                }
                catch (FormatException)
                {
                }

                // An empty argument or the text "undefined", in any case, clears the selection.
                if (string.IsNullOrEmpty(sTreeCallBackArgument) || string.Compare(sTreeCallBackArgument, "undefined", true) == 0)
                {
                    ReportTree.SelectedNode = null;
                }
                else
                {
                    Syncfusion.Web.UI.WebControls.Tools.TreeViewNode oTreeViewNode = ReportTree.SelectedNode;
                    // The lookup and highlight run only when the target differs from the currently
                    // selected node.
                    if (oTreeViewNode == null || string.Compare(oTreeViewNode.ID, sTreeCallBackArgument, true) != 0)
                    {
                        oTreeViewNode = ReportTree.FindNode(sTreeCallBackArgument);
                        if (oTreeViewNode == null)
                        {
                            // When the node is not in the loaded part of the tree,
                            // ReportTreeTool.Load is called with the ID and the tree is searched a
                            // second time.
                            ReportTreeTool.Load(ReportTree, sTreeCallBackArgument, new ReportTreeTool.CustomizeNode(CustomizeNode));
                            oTreeViewNode = ReportTree.FindNode(sTreeCallBackArgument);
                        }

                        ReportTree.SelectedNode = oTreeViewNode;
                        HighlightSelectedNode(oTreeViewNode);

                    }

                    // Must always expand the tree to show the selected node
                    Syncfusion.Web.UI.WebControls.Tools.TreeViewNode oParentNode = oTreeViewNode.ParentItem;
                    // Walks up to the root and expands every ancestor so the selected node is
                    // visible.
                    while (oParentNode != null)
                    {
                        oParentNode.Expanded = true;
                        oParentNode = oParentNode.ParentItem;
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
            }
        }
        catch (Exception ex)
        {
        }
    }

    private void HighlightSelectedNode(Syncfusion.Web.UI.WebControls.Tools.TreeViewNode node)
    {
        // The same string is inserted and later removed, so removal works only while both use this
        // exact text, trailing space included.
        string style = @"style=""background-color:Gray; color:White; padding:2px;"" ";
        if (!string.IsNullOrEmpty(TORVODEXSessionVariables.Instance.SelectedReportTreeReportID))
        {
            // The session remembers which report ID carries the highlight; the comparison ignores
            // case.
            if (string.Compare(TORVODEXSessionVariables.Instance.SelectedReportTreeReportID, node.ID, true) == 0)
            {
                // The node is already highlighted
                return;
            }
            else
            {
                // Remove the highlight from the previously clicked node.
                Syncfusion.Web.UI.WebControls.Tools.TreeViewNode oPrevNode = ReportTree.FindNode(
                   TORVODEXSessionVariables.Instance.SelectedReportTreeReportID);

                if (oPrevNode != null)
                {
                    oPrevNode.Text = oPrevNode.Text.Replace(style, string.Empty);
                }
            }
        }
        // Inserts the style into the anchor created by CustomizeNode, then records this node as
        // the highlighted one.
        node.Text = node.Text.Replace("<a href=", "<a " + style + "href=");
        TORVODEXSessionVariables.Instance.SelectedReportTreeReportID = node.ID;
    }
}
