using System;
using System.Windows.Forms;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.Panes.ReportPane
{
	/// <summary>
	/// Report pane
	/// </summary>
	public class ReportPane : Pane<ReportPaneCommands>
	{
		/// <summary>
		/// Occurs when a report pane command was initiated.
		/// </summary>
		public event System.EventHandler<ReportPaneCommandEventArgs> reportCommand;

		/// <summary>
		/// Initializes a new instance of ReportPane.
		/// </summary>
		public ReportPane(IApplicationContext context) : base(context)
		{
            this._context = context;

            // The pane always has exactly one root child, the report catalog node. Other members
            // reach it through RootNode[0].
            Torvodex.Reporting.Panes.ReportPane.Nodes.ReportCatalog reportCatalogClientNode = new Torvodex.Reporting.Panes.ReportPane.Nodes.ReportCatalog(this.Document);
            this.Document.RootNode.AddChild(reportCatalogClientNode);
            
            // Catalog content is loaded on login and released on logout, as handled below.
            this._context.LoggedIn += new EventHandler<LoggedInOutEventArgs>(ApplicationContext_LoggedIn);
            this._context.LoggingOut += new EventHandler<LoggingInOutEventArgs>(ApplicationContext_LoggingOut);
        }

        internal void FireEvent(object sender, ReportPaneCommandEventArgs e) {
            // Does nothing if nothing has subscribed to reportCommand.
            System.EventHandler<ReportPaneCommandEventArgs> handler = this.reportCommand;
            if(handler != null) {
                handler(sender, e);
            }
        }

		/// <summary>
		/// Select and expand root node
		/// </summary>
		/// <param name="expand"></param>
		public void SelectRoot(bool expand)
		{
            // Assumes the catalog node added in the constructor is present at index 0.
            ITreeNode rootNode = this.Document.RootNode[0];
            if(expand) {
                rootNode.Opened = true;
            }

            this.Document.SelectNode(rootNode.ID, true, 0);
		}

        public void Refresh()
        {
            this.View.Refresh();
        }

        /// <summary>
        /// Get! The IApplicationContext object
        /// </summary>
        public IApplicationContext ApplicationContext {
            get { return this._context;}
            set { this._context = value;}
        }

        public bool StartedWithAlea
        {
            get { return this._startedWithAlea; }
            set { this._startedWithAlea = value; }
        }
        
        /// <summary>
        /// Get! The type of the selected object (none or type of the selected object).
        /// </summary>
        public ReportPaneObjectType SelectedObjectType
        {
            get { return (ReportPaneObjectType)this.GetSelectedNodeType(); }
        }

        /// <summary>
        /// Get! The selected IReportCatalog object.
        /// </summary>
        public IReportCatalog SelectedReportCatalog
        {
            get { return this.GetSelectedNodeData<IReportCatalog>(); }
        }

        /// <summary>
        /// Get! The selected IFolder object.
        /// </summary>
        public IFolder SelectedFolder
        {
            get { return this.GetSelectedNodeData<IFolder>(); }
        }

        /// <summary>
        /// Get! The selected IReport object.
        /// </summary>
        public IReport SelectedReport
        {
            get { return this.GetSelectedNodeData<IReport>(); }
        }

        /// <summary>
        /// Select the specified IReportCatalog object.
        /// </summary>
        public bool Select(IReportCatalog catalog)
        {
            return this.Document.Select(catalog);
        }

        /// <summary>
        /// Select the specified IFolder object.
        /// </summary>
        public bool Select(IFolder folder)
        {
            return this.Document.Select(folder);
        }

        /// <summary>
        /// Select the specified IReport object.
        /// </summary>
        public bool Select(IReport report)
        {
            return this.Document.Select(report);
        }

        internal ReportPaneDocument Document
        {
            get { return base.document as ReportPaneDocument; }
        }
        #region --= override handler =--

        /// <summary>
        /// <see cref="Pane.CreateDocument"/>
        /// </summary>
        protected override PaneDocument<ReportPaneCommands> CreateDocument()
        {
            return new ReportPaneDocument(this);
        }

        /// <summary>
        /// <see cref="Pane.CreateView"/>
        /// </summary>
        protected override PaneView<ReportPaneCommands> CreateView()
        {
            return new ReportPaneView(this);
        }
        #endregion
        public PaneView<ReportPaneCommands> PaneView
        {
            get { return this.view; }
        }

        internal void ForceUpdate() {
            this.View.Refresh();
        }

        /// <summary>
        /// Stores the connection on the document before expanding the catalog, so the catalog can
        /// use it.
        /// </summary>
        /// <summary>Shows the catalog of a connection that logged in before the pane was created.</summary>
        protected void ShowConnection(IApplicationConnection connection) {
            (this.Document as ReportPaneDocument).ApplicationConnection = connection;
            (this.Document.RootNode[0].Provider as Nodes.ReportCatalog).Expand(connection);
        }

        private void ApplicationContext_LoggedIn(object sender, LoggedInOutEventArgs e) {
            //Force update of pane document since it just got connected (Client)
            (this.Document as ReportPaneDocument).ApplicationConnection = e.Connection;
            (this.Document.RootNode[0].Provider as Nodes.ReportCatalog).Expand(e.Connection);
        }

        private void ApplicationContext_LoggingOut(object sender, LoggingInOutEventArgs e) {
            // A logout that another handler has cancelled leaves the tree untouched.
            if(!e.Cancel) {
                //UnsubscriveEvents from Folders and Reports in Catalog
                this.Document.SelectNode(this.Document.RootNode[0].ID);
                IApplicationConnection connection = (this.Document as ReportPaneDocument).ApplicationConnection;
                if(connection != null && connection.ReportCatalog != null) {
                    // GetChilds(true) is expected to include nested nodes, so folders and reports
                    // at every level stop listening before the folders are released.
                    foreach(ITreeNodeExt2 node in this.Document.RootNode[0].GetChilds(true)) {
                        if(node.Provider is Nodes.Folder) {
                            (node.Provider as Nodes.Folder).UnsubscribeEvents(true);
                        } 
                        if(node.Provider is Nodes.ReportBase) {
                            (node.Provider as Nodes.ReportBase).UnsubscribeEvents();
                        }
                    }
                }
                
                //Release folders in Catalog and all Nodes
                (this.Document.RootNode[0].Provider as Nodes.ReportCatalog).Colapse();
                // Collapsing the tree comes first and releasing the catalog folders second, so the
                // tree no longer refers to the folders when they are released.
                if(connection != null && connection.ReportCatalog != null) {
                    connection.ReportCatalog.ReleaseFolders();
                }
            }
        }

        private bool _startedWithAlea = false;
        private IApplicationContext _context;
    }
}
