/*
 * A Windows Forms settings page for portal options: its tabbed controls sit inside panel1, and
 * private fields behind them hold the committed values. Values reach the fields from XML or from
 * LoadDefaultSettings, and LoadStoredSettingsIntoControls pushes them into the controls for
 * editing. CheckSettingsForApplying validates the edits, ApplySettingsChanges copies control state
 * back into the fields, and SaveSettingsToXML writes the fields out. Every control change raises
 * SettingsChanged. The public read-only properties expose only the committed fields, never
 * unapplied edits. The validation message is passed through the TranslateValue event.
 */
#region Using directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Agora.ReportDesk.Common;
#endregion


namespace Agora.ReportDesk.GUI.Console.Settings
{
    /// <summary>
    /// Summary description for ReportDeskPortalSettings.
    /// </summary>
    public sealed class ReportDeskPortalSettings : System.Windows.Forms.Form, ReportDeskSettingsHandler
    {
		/// <summary>
		/// Designer-created controls; their values are the uncommitted editing state until
		/// ApplySettingsChanges copies them into the fields below.
		/// </summary>
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.CheckBox chkPortalEnabled;
		private System.Windows.Forms.Label lblPortalLocation;
		private System.Windows.Forms.TextBox txtPortalLocation;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPage1;
		private TabPage tabPage2;
		private TabPage tabPage3;
        private CheckBox chkAutoRefresh;
        private GroupBox gbRefresh;
        private NumericUpDown upDownInterval;
        private GroupBox groupBox2;
        private RadioButton optJavascriptAuto;
        private RadioButton optJavascriptDisabled;
        private RadioButton optJavascriptEnabled;
		#region vars

		/// <summary>
		/// Committed settings. These fields, not the controls, are what the properties return and
		/// what SaveSettingsToXML writes. Fields without an initializer start at false or 0 until
		/// LoadDefaultSettings or LoadSettingsFromXML assigns them.
		/// </summary>
		private string _portalLocation = "";
        private bool _portalEnabled = false;
        private bool _displayTree;
        private bool _displayIcons;
        private bool _allowExpandCollapse;
        private bool _limitChildren = false;
        private bool _displayChildren;
        private bool _pathToRoot = false;
        private bool _lazyLoad;
        /// <summary>
        /// _maxDepth starts at 0, which is below upDownMaxDepth's minimum of 1. It must therefore
        /// be set by LoadDefaultSettings (to 10) or by LoadSettingsFromXML before
        /// LoadStoredSettingsIntoControls copies it into that control.
        /// </summary>
        private int _maxDepth;
        /// <summary>
        /// Persisted as its integer value and restored by casting, so the enum's numeric values
        /// must stay stable for saved XML to keep its meaning.
        /// </summary>
        private PortalJavaScriptSupport _scriptMode;
        private bool _autoRefreshEnabled = false;
        private int _autoRefreshInterval = 60;
        private GroupBox gbTreeOptions;
        private TabControl tabControl2;
        private TabPage tabPage4;
        private GroupBox gbLogoSource;
        private TextBox txtLogoSource;
        private GroupBox gbTreeLocation;
        private ComboBox cmboTreeLocation;
        private CheckBox chkDisplayChildren;
        private CheckBox chkDisplayIcons;
        private CheckBox chkLimitChildDepth;
        private CheckBox chkDisplayPathToRoot;
        private Label lblMaxDepth;
        private NumericUpDown upDownMaxDepth;
        private CheckBox chkTreeResizeable;
        private GroupBox gbInitalTreeWidth;
        private NumericUpDown udTreeWidth;
        private TabPage tabPage5;
        private CheckBox chkDefaultPinned;
        private CheckBox chkAllowContextMenu;
        private CheckBox chkAllowSubTrees;
        private GroupBox gbTreeMaxSize;
        private Label lblPercent;
        private NumericUpDown udTreeMaxSize;
        private CheckBox chkCacheNodesOnClient;
        private CheckBox chkReloadDisplayOnClick;
        private TabPage tabPage6;
        private CheckBox chkAllowExpandCollapse;
        private CheckBox chkLazyLoad;
        private CheckBox chkDisplayTree;
        private bool _reloadOnClick = false;
        private PortalTreeLocation _treeLocation;
        private int _initalTreeWidth = 235;
        /// <summary>
        /// Edited through udTreeMaxSize, which sits next to a "%" label and keeps the NumericUpDown
        /// default range of 0 to 100.
        /// </summary>
        private int _treeSizeMax = 35;
        private bool _treeResizeable = true;
        private bool _defaultPinned = false;
        private bool _allowContextMenu = true;
        private bool _allowSubTrees = true;
        private bool _cacheNodesOnClient = true;
        private string _logoSource = "";
        
		#endregion


#region Fire events
		/// <summary>
		/// SettingsChanged delegate
		/// </summary>
		public event SettingsChangedHandler SettingsChanged;

		/// <summary>
		/// Fires the onSettingsChanged delegate
		/// </summary>
		private void fireSettingsChanged()
		{
			// Raising the event only when there is a subscriber avoids a NullReferenceException;
			// the event carries no information about which control changed.
			if (SettingsChanged != null)
				SettingsChanged();
		}

		/// <summary>
		/// translating values
		/// </summary>
		public event TranslateValueHandler TranslateValue;
		private string fireTranslateValue(string value, string[] parameters)
		{
			if (this.TranslateValue != null)
				return (this.TranslateValue(value, parameters));
			
			return value;
		}
#endregion

        /// <summary>
        /// The public properties below read the committed fields only, so edits in the controls are
        /// not visible through them until ApplySettingsChanges runs.
        /// </summary>
        public bool DefaultPinned
        {
            get { return _defaultPinned; }
        }

        public bool ReloadOnClick
        {
            get { return _reloadOnClick; }
        }

        public bool CacheNodesOnClient
        {
            get { return _cacheNodesOnClient; }
        }

        public bool AllowSubTrees
        {
            get { return _allowSubTrees; }
        }

        public bool AllowContextMenu
        {
            get { return _allowContextMenu; }
        }

        public int TreeSizeMax
        {
            get { return _treeSizeMax; }
        }

        public int InitalTreeWidth
        {
            get { return _initalTreeWidth; }
        }

        public bool TreeResizeable
        {
            get { return _treeResizeable; }
        }

        public string LogoSource
        {
            get { return _logoSource; }
        }

        public PortalTreeLocation TreeLocation
        {
            get { return _treeLocation; }
        }

        public PortalJavaScriptSupport JavascriptSupport
        {
            get { return _scriptMode; }
        }

        public bool AutoRefreshEnabled
        {
            get { return _autoRefreshEnabled; }
        }

        public int AutoRefreshInterval
        {
            get { return _autoRefreshInterval; }
        }

        public bool LazyLoad
        {
            get { return _lazyLoad; }
        }

        public int MaxDepth
        {
            get { return _maxDepth; }
        }

        public bool DisplayPathToRoot
        {
            get { return _pathToRoot; }
        }

        public bool DisplayChildren
        {
            get { return _displayChildren; }
        }

        public bool LimitChildren
        {
            get { return _limitChildren; }
        }

        public bool AllowExpandCollapse
        {
            get { return _allowExpandCollapse; }
        }

        public bool DisplayIcons
        {
            get { return _displayIcons; }
        }

        public bool DisplayTree
        {
            get { return _displayTree; }
        }

        public string PortalLocation
        {
            get { return _portalLocation; }
        }

        public bool PortalEnabled
        {
            get { return _portalEnabled; }
        }

		/// <summary>
		/// Both combo items must exist before LoadStoredSettingsIntoControls sets SelectedIndex;
		/// otherwise any index would be out of range.
		/// </summary>
		public ReportDeskPortalSettings()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            // Item order defines the mapping to PortalTreeLocation: ApplySettingsChanges casts the
            // selected index directly to that enum, and LoadStoredSettingsIntoControls casts it
            // back.
            cmboTreeLocation.Items.Add("@LEFT");
            cmboTreeLocation.Items.Add("@RIGHT");			
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are released only on explicit disposal, while the base Form
			// cleanup runs in both cases.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );

		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportDeskPortalSettings));
            this.panel1 = new System.Windows.Forms.Panel();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.chkPortalEnabled = new System.Windows.Forms.CheckBox();
            this.txtPortalLocation = new System.Windows.Forms.TextBox();
            this.lblPortalLocation = new System.Windows.Forms.Label();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.gbTreeOptions = new System.Windows.Forms.GroupBox();
            this.tabControl2 = new System.Windows.Forms.TabControl();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.gbLogoSource = new System.Windows.Forms.GroupBox();
            this.txtLogoSource = new System.Windows.Forms.TextBox();
            this.gbTreeLocation = new System.Windows.Forms.GroupBox();
            this.cmboTreeLocation = new System.Windows.Forms.ComboBox();
            this.chkDisplayChildren = new System.Windows.Forms.CheckBox();
            this.chkDisplayIcons = new System.Windows.Forms.CheckBox();
            this.chkLimitChildDepth = new System.Windows.Forms.CheckBox();
            this.chkDisplayPathToRoot = new System.Windows.Forms.CheckBox();
            this.lblMaxDepth = new System.Windows.Forms.Label();
            this.upDownMaxDepth = new System.Windows.Forms.NumericUpDown();
            this.chkTreeResizeable = new System.Windows.Forms.CheckBox();
            this.gbInitalTreeWidth = new System.Windows.Forms.GroupBox();
            this.udTreeWidth = new System.Windows.Forms.NumericUpDown();
            this.tabPage5 = new System.Windows.Forms.TabPage();
            this.chkDefaultPinned = new System.Windows.Forms.CheckBox();
            this.chkAllowContextMenu = new System.Windows.Forms.CheckBox();
            this.chkAllowSubTrees = new System.Windows.Forms.CheckBox();
            this.gbTreeMaxSize = new System.Windows.Forms.GroupBox();
            this.lblPercent = new System.Windows.Forms.Label();
            this.udTreeMaxSize = new System.Windows.Forms.NumericUpDown();
            this.chkCacheNodesOnClient = new System.Windows.Forms.CheckBox();
            this.chkReloadDisplayOnClick = new System.Windows.Forms.CheckBox();
            this.tabPage6 = new System.Windows.Forms.TabPage();
            this.chkAllowExpandCollapse = new System.Windows.Forms.CheckBox();
            this.chkLazyLoad = new System.Windows.Forms.CheckBox();
            this.chkDisplayTree = new System.Windows.Forms.CheckBox();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.chkAutoRefresh = new System.Windows.Forms.CheckBox();
            this.gbRefresh = new System.Windows.Forms.GroupBox();
            this.upDownInterval = new System.Windows.Forms.NumericUpDown();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.optJavascriptAuto = new System.Windows.Forms.RadioButton();
            this.optJavascriptDisabled = new System.Windows.Forms.RadioButton();
            this.optJavascriptEnabled = new System.Windows.Forms.RadioButton();
            this.panel1.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.gbTreeOptions.SuspendLayout();
            this.tabControl2.SuspendLayout();
            this.tabPage4.SuspendLayout();
            this.gbLogoSource.SuspendLayout();
            this.gbTreeLocation.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.upDownMaxDepth)).BeginInit();
            this.gbInitalTreeWidth.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udTreeWidth)).BeginInit();
            this.tabPage5.SuspendLayout();
            this.gbTreeMaxSize.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udTreeMaxSize)).BeginInit();
            this.tabPage6.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.gbRefresh.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.upDownInterval)).BeginInit();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.AutoScroll = true;
            this.panel1.AutoScrollMinSize = new System.Drawing.Size(272, 302);
            this.panel1.Controls.Add(this.tabControl1);
            this.panel1.Location = new System.Drawing.Point(8, 8);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(400, 385);
            this.panel1.TabIndex = 0;
            // 
            // tabControl1
            // 
            this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Controls.Add(this.tabPage3);
            this.tabControl1.Location = new System.Drawing.Point(4, 4);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(393, 378);
            this.tabControl1.TabIndex = 3;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.chkPortalEnabled);
            this.tabPage1.Controls.Add(this.txtPortalLocation);
            this.tabPage1.Controls.Add(this.lblPortalLocation);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(385, 352);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Tag = "@PORTAL";
            this.tabPage1.Text = "Portal";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // chkPortalEnabled
            // 
            this.chkPortalEnabled.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.chkPortalEnabled.Location = new System.Drawing.Point(6, 6);
            this.chkPortalEnabled.Name = "chkPortalEnabled";
            this.chkPortalEnabled.Size = new System.Drawing.Size(373, 16);
            this.chkPortalEnabled.TabIndex = 0;
            this.chkPortalEnabled.Tag = "@ENABLED";
            this.chkPortalEnabled.Text = "Enabled";
            this.chkPortalEnabled.CheckedChanged += new System.EventHandler(this.chkPortalEnabled_CheckedChanged);
            // 
            // txtPortalLocation
            // 
            this.txtPortalLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.txtPortalLocation.Enabled = false;
            this.txtPortalLocation.Location = new System.Drawing.Point(22, 52);
            this.txtPortalLocation.Name = "txtPortalLocation";
            this.txtPortalLocation.Size = new System.Drawing.Size(357, 20);
            this.txtPortalLocation.TabIndex = 1;
            this.txtPortalLocation.TextChanged += new System.EventHandler(this.txtPortalLocation_TextChanged);
            // 
            // lblPortalLocation
            // 
            this.lblPortalLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.lblPortalLocation.Enabled = false;
            this.lblPortalLocation.Location = new System.Drawing.Point(22, 33);
            this.lblPortalLocation.Name = "lblPortalLocation";
            this.lblPortalLocation.Size = new System.Drawing.Size(357, 16);
            this.lblPortalLocation.TabIndex = 2;
            this.lblPortalLocation.Tag = "@URL_ADDRESS";
            this.lblPortalLocation.Text = "URL Location";
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.gbTreeOptions);
            this.tabPage2.Controls.Add(this.chkDisplayTree);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(385, 352);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Tag = "@NODE_DEF_OPT";
            this.tabPage2.Text = "Default Tree Options";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // gbTreeOptions
            // 
            this.gbTreeOptions.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbTreeOptions.Controls.Add(this.tabControl2);
            this.gbTreeOptions.Location = new System.Drawing.Point(6, 29);
            this.gbTreeOptions.Name = "gbTreeOptions";
            this.gbTreeOptions.Size = new System.Drawing.Size(373, 317);
            this.gbTreeOptions.TabIndex = 1;
            this.gbTreeOptions.TabStop = false;
            this.gbTreeOptions.Tag = "@TREE_OPTIONS";
            this.gbTreeOptions.Text = "Tree Options";
            // 
            // tabControl2
            // 
            this.tabControl2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl2.Controls.Add(this.tabPage4);
            this.tabControl2.Controls.Add(this.tabPage5);
            this.tabControl2.Controls.Add(this.tabPage6);
            this.tabControl2.Location = new System.Drawing.Point(7, 19);
            this.tabControl2.Name = "tabControl2";
            this.tabControl2.SelectedIndex = 0;
            this.tabControl2.Size = new System.Drawing.Size(360, 292);
            this.tabControl2.TabIndex = 0;
            // 
            // tabPage4
            // 
            this.tabPage4.AutoScroll = true;
            this.tabPage4.AutoScrollMinSize = new System.Drawing.Size(312, 260);
            this.tabPage4.Controls.Add(this.gbLogoSource);
            this.tabPage4.Controls.Add(this.gbTreeLocation);
            this.tabPage4.Controls.Add(this.chkDisplayChildren);
            this.tabPage4.Controls.Add(this.chkDisplayIcons);
            this.tabPage4.Controls.Add(this.chkLimitChildDepth);
            this.tabPage4.Controls.Add(this.chkDisplayPathToRoot);
            this.tabPage4.Controls.Add(this.lblMaxDepth);
            this.tabPage4.Controls.Add(this.upDownMaxDepth);
            this.tabPage4.Controls.Add(this.chkTreeResizeable);
            this.tabPage4.Controls.Add(this.gbInitalTreeWidth);
            this.tabPage4.Location = new System.Drawing.Point(4, 22);
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage4.Size = new System.Drawing.Size(352, 266);
            this.tabPage4.TabIndex = 0;
            this.tabPage4.Tag = "@COMMON";
            this.tabPage4.Text = "Common";
            this.tabPage4.UseVisualStyleBackColor = true;
            // 
            // gbLogoSource
            // 
            this.gbLogoSource.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.gbLogoSource.Controls.Add(this.txtLogoSource);
            this.gbLogoSource.Location = new System.Drawing.Point(9, 202);
            this.gbLogoSource.Name = "gbLogoSource";
            this.gbLogoSource.Size = new System.Drawing.Size(337, 51);
            this.gbLogoSource.TabIndex = 8;
            this.gbLogoSource.TabStop = false;
            this.gbLogoSource.Tag = "@LOGO_SOURCE";
            this.gbLogoSource.Text = "Logo Source";
            // 
            // txtLogoSource
            // 
            this.txtLogoSource.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.txtLogoSource.Location = new System.Drawing.Point(6, 25);
            this.txtLogoSource.Name = "txtLogoSource";
            this.txtLogoSource.Size = new System.Drawing.Size(325, 20);
            this.txtLogoSource.TabIndex = 0;
            this.txtLogoSource.TextChanged += new System.EventHandler(this.txtLogoSource_TextChanged);
            // 
            // gbTreeLocation
            // 
            this.gbTreeLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.gbTreeLocation.Controls.Add(this.cmboTreeLocation);
            this.gbTreeLocation.Location = new System.Drawing.Point(6, 6);
            this.gbTreeLocation.Name = "gbTreeLocation";
            this.gbTreeLocation.Size = new System.Drawing.Size(340, 46);
            this.gbTreeLocation.TabIndex = 0;
            this.gbTreeLocation.TabStop = false;
            this.gbTreeLocation.Tag = "@TREE_LOCATION";
            this.gbTreeLocation.Text = "Tree Location";
            // 
            // cmboTreeLocation
            // 
            this.cmboTreeLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.cmboTreeLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboTreeLocation.FormattingEnabled = true;
            this.cmboTreeLocation.Location = new System.Drawing.Point(6, 16);
            this.cmboTreeLocation.Name = "cmboTreeLocation";
            this.cmboTreeLocation.Size = new System.Drawing.Size(328, 21);
            this.cmboTreeLocation.TabIndex = 0;
            this.cmboTreeLocation.SelectedIndexChanged += new System.EventHandler(this.cmboTreeLocation_SelectedIndexChanged);
            // 
            // chkDisplayChildren
            // 
            this.chkDisplayChildren.AutoSize = true;
            this.chkDisplayChildren.Location = new System.Drawing.Point(12, 58);
            this.chkDisplayChildren.Name = "chkDisplayChildren";
            this.chkDisplayChildren.Size = new System.Drawing.Size(101, 17);
            this.chkDisplayChildren.TabIndex = 1;
            this.chkDisplayChildren.Tag = "@DISPLAY% +@NODE_CHILDREN";
            this.chkDisplayChildren.Text = "Display Children";
            this.chkDisplayChildren.CheckedChanged += new System.EventHandler(this.chkDisplayChildren_CheckedChanged);
            // 
            // chkDisplayIcons
            // 
            this.chkDisplayIcons.AutoSize = true;
            this.chkDisplayIcons.Location = new System.Drawing.Point(12, 127);
            this.chkDisplayIcons.Name = "chkDisplayIcons";
            this.chkDisplayIcons.Size = new System.Drawing.Size(89, 17);
            this.chkDisplayIcons.TabIndex = 4;
            this.chkDisplayIcons.Tag = "@DISPLAY% +@ICONS";
            this.chkDisplayIcons.Text = "Display Icons";
            this.chkDisplayIcons.CheckedChanged += new System.EventHandler(this.chkDisplayIcons_CheckedChanged);
            // 
            // chkLimitChildDepth
            // 
            this.chkLimitChildDepth.AutoSize = true;
            this.chkLimitChildDepth.Location = new System.Drawing.Point(25, 81);
            this.chkLimitChildDepth.Name = "chkLimitChildDepth";
            this.chkLimitChildDepth.Size = new System.Drawing.Size(105, 17);
            this.chkLimitChildDepth.TabIndex = 2;
            this.chkLimitChildDepth.Tag = "@NODE_CHILD_DLT";
            this.chkLimitChildDepth.Text = "Limit Child Depth";
            this.chkLimitChildDepth.CheckedChanged += new System.EventHandler(this.chkLimitChildDepth_CheckedChanged);
            // 
            // chkDisplayPathToRoot
            // 
            this.chkDisplayPathToRoot.AutoSize = true;
            this.chkDisplayPathToRoot.Location = new System.Drawing.Point(12, 150);
            this.chkDisplayPathToRoot.Name = "chkDisplayPathToRoot";
            this.chkDisplayPathToRoot.Size = new System.Drawing.Size(127, 17);
            this.chkDisplayPathToRoot.TabIndex = 5;
            this.chkDisplayPathToRoot.Tag = "@DISPLAY% +@NODE_PATH_ROOT";
            this.chkDisplayPathToRoot.Text = "Display Path To Root";
            this.chkDisplayPathToRoot.CheckedChanged += new System.EventHandler(this.chkDisplayPathToRoot_CheckedChanged);
            // 
            // lblMaxDepth
            // 
            this.lblMaxDepth.AutoSize = true;
            this.lblMaxDepth.Location = new System.Drawing.Point(22, 101);
            this.lblMaxDepth.Name = "lblMaxDepth";
            this.lblMaxDepth.Size = new System.Drawing.Size(59, 13);
            this.lblMaxDepth.TabIndex = 20;
            this.lblMaxDepth.Tag = "@NODE_MAX_DEPTH";
            this.lblMaxDepth.Text = "Max Depth";
            this.lblMaxDepth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // upDownMaxDepth
            // 
            this.upDownMaxDepth.Location = new System.Drawing.Point(92, 101);
            this.upDownMaxDepth.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.upDownMaxDepth.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.upDownMaxDepth.Name = "upDownMaxDepth";
            this.upDownMaxDepth.Size = new System.Drawing.Size(109, 20);
            this.upDownMaxDepth.TabIndex = 3;
            this.upDownMaxDepth.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.upDownMaxDepth.ValueChanged += new System.EventHandler(this.upDownMaxDepth_ValueChanged);
            // 
            // chkTreeResizeable
            // 
            this.chkTreeResizeable.AutoSize = true;
            this.chkTreeResizeable.Location = new System.Drawing.Point(12, 173);
            this.chkTreeResizeable.Name = "chkTreeResizeable";
            this.chkTreeResizeable.Size = new System.Drawing.Size(97, 17);
            this.chkTreeResizeable.TabIndex = 6;
            this.chkTreeResizeable.Tag = "@TREE_RESIZEABL";
            this.chkTreeResizeable.Text = "Tree Resizable";
            this.chkTreeResizeable.UseVisualStyleBackColor = true;
            this.chkTreeResizeable.CheckedChanged += new System.EventHandler(this.chkTreeResizeable_CheckedChanged);
            // 
            // gbInitalTreeWidth
            // 
            this.gbInitalTreeWidth.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.gbInitalTreeWidth.Controls.Add(this.udTreeWidth);
            this.gbInitalTreeWidth.Location = new System.Drawing.Point(186, 150);
            this.gbInitalTreeWidth.MinimumSize = new System.Drawing.Size(122, 46);
            this.gbInitalTreeWidth.Name = "gbInitalTreeWidth";
            this.gbInitalTreeWidth.Size = new System.Drawing.Size(160, 46);
            this.gbInitalTreeWidth.TabIndex = 7;
            this.gbInitalTreeWidth.TabStop = false;
            this.gbInitalTreeWidth.Tag = "@TREE_INIT_WIDT";
            this.gbInitalTreeWidth.Text = "Inital Tree Width";
            // 
            // udTreeWidth
            // 
            this.udTreeWidth.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.udTreeWidth.Location = new System.Drawing.Point(7, 19);
            this.udTreeWidth.Maximum = new decimal(new int[] {
            500,
            0,
            0,
            0});
            this.udTreeWidth.Minimum = new decimal(new int[] {
            170,
            0,
            0,
            0});
            this.udTreeWidth.Name = "udTreeWidth";
            this.udTreeWidth.Size = new System.Drawing.Size(143, 20);
            this.udTreeWidth.TabIndex = 0;
            this.udTreeWidth.Value = new decimal(new int[] {
            235,
            0,
            0,
            0});
            this.udTreeWidth.ValueChanged += new System.EventHandler(this.udTreeWidth_ValueChanged);
            // 
            // tabPage5
            // 
            this.tabPage5.Controls.Add(this.chkDefaultPinned);
            this.tabPage5.Controls.Add(this.chkAllowContextMenu);
            this.tabPage5.Controls.Add(this.chkAllowSubTrees);
            this.tabPage5.Controls.Add(this.gbTreeMaxSize);
            this.tabPage5.Controls.Add(this.chkCacheNodesOnClient);
            this.tabPage5.Controls.Add(this.chkReloadDisplayOnClick);
            this.tabPage5.Location = new System.Drawing.Point(4, 22);
            this.tabPage5.Name = "tabPage5";
            this.tabPage5.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage5.Size = new System.Drawing.Size(352, 266);
            this.tabPage5.TabIndex = 1;
            this.tabPage5.Tag = "@SCRIPT_JAVA";
            this.tabPage5.Text = "Javascript";
            this.tabPage5.UseVisualStyleBackColor = true;
            // 
            // chkDefaultPinned
            // 
            this.chkDefaultPinned.AutoSize = true;
            this.chkDefaultPinned.Location = new System.Drawing.Point(13, 151);
            this.chkDefaultPinned.Name = "chkDefaultPinned";
            this.chkDefaultPinned.Size = new System.Drawing.Size(96, 17);
            this.chkDefaultPinned.TabIndex = 5;
            this.chkDefaultPinned.Tag = "@WINDOW_PIN_DEF";
            this.chkDefaultPinned.Text = "Default Pinned";
            this.chkDefaultPinned.UseVisualStyleBackColor = true;
            this.chkDefaultPinned.CheckedChanged += new System.EventHandler(this.chkDefaultPinned_CheckedChanged);
            // 
            // chkAllowContextMenu
            // 
            this.chkAllowContextMenu.AutoSize = true;
            this.chkAllowContextMenu.Location = new System.Drawing.Point(13, 58);
            this.chkAllowContextMenu.Name = "chkAllowContextMenu";
            this.chkAllowContextMenu.Size = new System.Drawing.Size(120, 17);
            this.chkAllowContextMenu.TabIndex = 1;
            this.chkAllowContextMenu.Tag = "@MENU_ALLOW_CNT";
            this.chkAllowContextMenu.Text = "Allow Context Menu";
            this.chkAllowContextMenu.UseVisualStyleBackColor = true;
            this.chkAllowContextMenu.CheckedChanged += new System.EventHandler(this.chkAllowContextMenu_CheckedChanged);
            // 
            // chkAllowSubTrees
            // 
            this.chkAllowSubTrees.AutoSize = true;
            this.chkAllowSubTrees.Location = new System.Drawing.Point(28, 81);
            this.chkAllowSubTrees.Name = "chkAllowSubTrees";
            this.chkAllowSubTrees.Size = new System.Drawing.Size(103, 17);
            this.chkAllowSubTrees.TabIndex = 2;
            this.chkAllowSubTrees.Tag = "@TREE_ALLOW_SUB";
            this.chkAllowSubTrees.Text = "Allow Sub Trees";
            this.chkAllowSubTrees.UseVisualStyleBackColor = true;
            this.chkAllowSubTrees.CheckedChanged += new System.EventHandler(this.chkAllowSubTrees_CheckedChanged);
            // 
            // gbTreeMaxSize
            // 
            this.gbTreeMaxSize.Controls.Add(this.lblPercent);
            this.gbTreeMaxSize.Controls.Add(this.udTreeMaxSize);
            this.gbTreeMaxSize.Location = new System.Drawing.Point(6, 6);
            this.gbTreeMaxSize.Name = "gbTreeMaxSize";
            this.gbTreeMaxSize.Size = new System.Drawing.Size(209, 46);
            this.gbTreeMaxSize.TabIndex = 0;
            this.gbTreeMaxSize.TabStop = false;
            this.gbTreeMaxSize.Tag = "@TREE_MAX_SIZE";
            this.gbTreeMaxSize.Text = "Tree Max Size";
            // 
            // lblPercent
            // 
            this.lblPercent.AutoSize = true;
            this.lblPercent.Location = new System.Drawing.Point(188, 21);
            this.lblPercent.Name = "lblPercent";
            this.lblPercent.Size = new System.Drawing.Size(15, 13);
            this.lblPercent.TabIndex = 1;
            this.lblPercent.Text = "%";
            // 
            // udTreeMaxSize
            // 
            this.udTreeMaxSize.Location = new System.Drawing.Point(7, 19);
            this.udTreeMaxSize.Name = "udTreeMaxSize";
            this.udTreeMaxSize.Size = new System.Drawing.Size(175, 20);
            this.udTreeMaxSize.TabIndex = 0;
            this.udTreeMaxSize.Value = new decimal(new int[] {
            35,
            0,
            0,
            0});
            this.udTreeMaxSize.ValueChanged += new System.EventHandler(this.udTreeMaxSize_ValueChanged);
            // 
            // chkCacheNodesOnClient
            // 
            this.chkCacheNodesOnClient.AutoSize = true;
            this.chkCacheNodesOnClient.Location = new System.Drawing.Point(13, 104);
            this.chkCacheNodesOnClient.Name = "chkCacheNodesOnClient";
            this.chkCacheNodesOnClient.Size = new System.Drawing.Size(137, 17);
            this.chkCacheNodesOnClient.TabIndex = 3;
            this.chkCacheNodesOnClient.Tag = "@NODES_CLIENT_C";
            this.chkCacheNodesOnClient.Text = "Cache Nodes On Client";
            this.chkCacheNodesOnClient.UseVisualStyleBackColor = true;
            this.chkCacheNodesOnClient.CheckedChanged += new System.EventHandler(this.chkCacheNodesOnClient_CheckedChanged);
            // 
            // chkReloadDisplayOnClick
            // 
            this.chkReloadDisplayOnClick.AutoSize = true;
            this.chkReloadDisplayOnClick.Location = new System.Drawing.Point(13, 127);
            this.chkReloadDisplayOnClick.Name = "chkReloadDisplayOnClick";
            this.chkReloadDisplayOnClick.Size = new System.Drawing.Size(135, 17);
            this.chkReloadDisplayOnClick.TabIndex = 4;
            this.chkReloadDisplayOnClick.Tag = "@EVENT_ONCLICKR";
            this.chkReloadDisplayOnClick.Text = "Reload display on click";
            this.chkReloadDisplayOnClick.UseVisualStyleBackColor = true;
            this.chkReloadDisplayOnClick.CheckedChanged += new System.EventHandler(this.chkReloadDisplayOnClick_CheckedChanged);
            // 
            // tabPage6
            // 
            this.tabPage6.Controls.Add(this.chkAllowExpandCollapse);
            this.tabPage6.Controls.Add(this.chkLazyLoad);
            this.tabPage6.Location = new System.Drawing.Point(4, 22);
            this.tabPage6.Name = "tabPage6";
            this.tabPage6.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage6.Size = new System.Drawing.Size(352, 266);
            this.tabPage6.TabIndex = 2;
            this.tabPage6.Tag = "@SCRIPT_JAVA_NO";
            this.tabPage6.Text = "Non-Javascript";
            this.tabPage6.UseVisualStyleBackColor = true;
            // 
            // chkAllowExpandCollapse
            // 
            this.chkAllowExpandCollapse.AutoSize = true;
            this.chkAllowExpandCollapse.Location = new System.Drawing.Point(6, 6);
            this.chkAllowExpandCollapse.Name = "chkAllowExpandCollapse";
            this.chkAllowExpandCollapse.Size = new System.Drawing.Size(135, 17);
            this.chkAllowExpandCollapse.TabIndex = 0;
            this.chkAllowExpandCollapse.Tag = "@EXPAND_CL_ALLW";
            this.chkAllowExpandCollapse.Text = "Allow Expand/Collapse";
            this.chkAllowExpandCollapse.CheckedChanged += new System.EventHandler(this.chkAllowExpandCollapse_CheckedChanged);
            // 
            // chkLazyLoad
            // 
            this.chkLazyLoad.AutoSize = true;
            this.chkLazyLoad.Location = new System.Drawing.Point(6, 29);
            this.chkLazyLoad.Name = "chkLazyLoad";
            this.chkLazyLoad.Size = new System.Drawing.Size(100, 17);
            this.chkLazyLoad.TabIndex = 1;
            this.chkLazyLoad.Tag = "@NODE_LAZY_LOAD";
            this.chkLazyLoad.Text = "Lazy Load Tree";
            this.chkLazyLoad.CheckedChanged += new System.EventHandler(this.chkLazyLoad_CheckedChanged);
            // 
            // chkDisplayTree
            // 
            this.chkDisplayTree.AutoSize = true;
            this.chkDisplayTree.Location = new System.Drawing.Point(6, 6);
            this.chkDisplayTree.Name = "chkDisplayTree";
            this.chkDisplayTree.Size = new System.Drawing.Size(85, 17);
            this.chkDisplayTree.TabIndex = 0;
            this.chkDisplayTree.Tag = "@DISPLAY% +@TREE";
            this.chkDisplayTree.Text = "Display Tree";
            this.chkDisplayTree.CheckedChanged += new System.EventHandler(this.chkDisplayTree_CheckedChanged);
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.chkAutoRefresh);
            this.tabPage3.Controls.Add(this.gbRefresh);
            this.tabPage3.Controls.Add(this.groupBox2);
            this.tabPage3.Location = new System.Drawing.Point(4, 22);
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage3.Size = new System.Drawing.Size(385, 352);
            this.tabPage3.TabIndex = 2;
            this.tabPage3.Tag = "@OPTIONS_DEFAUL";
            this.tabPage3.Text = "Default Options";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // chkAutoRefresh
            // 
            this.chkAutoRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.chkAutoRefresh.Location = new System.Drawing.Point(6, 103);
            this.chkAutoRefresh.Name = "chkAutoRefresh";
            this.chkAutoRefresh.Size = new System.Drawing.Size(373, 17);
            this.chkAutoRefresh.TabIndex = 1;
            this.chkAutoRefresh.Tag = "@REFRESH_AUTO";
            this.chkAutoRefresh.Text = "Auto Refresh";
            this.chkAutoRefresh.CheckedChanged += new System.EventHandler(this.chkAutoRefresh_CheckedChanged);
            // 
            // gbRefresh
            // 
            this.gbRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.gbRefresh.Controls.Add(this.upDownInterval);
            this.gbRefresh.Location = new System.Drawing.Point(30, 127);
            this.gbRefresh.Name = "gbRefresh";
            this.gbRefresh.Size = new System.Drawing.Size(349, 56);
            this.gbRefresh.TabIndex = 2;
            this.gbRefresh.TabStop = false;
            this.gbRefresh.Tag = "@REFRESH_INT_SC";
            this.gbRefresh.Text = "Refresh Interval (seconds)";
            // 
            // upDownInterval
            // 
            this.upDownInterval.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.upDownInterval.Location = new System.Drawing.Point(6, 24);
            this.upDownInterval.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.upDownInterval.Minimum = new decimal(new int[] {
            60,
            0,
            0,
            0});
            this.upDownInterval.Name = "upDownInterval";
            this.upDownInterval.Size = new System.Drawing.Size(335, 20);
            this.upDownInterval.TabIndex = 0;
            this.upDownInterval.Value = new decimal(new int[] {
            60,
            0,
            0,
            0});
            this.upDownInterval.ValueChanged += new System.EventHandler(this.upDownInterval_ValueChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.groupBox2.Controls.Add(this.optJavascriptAuto);
            this.groupBox2.Controls.Add(this.optJavascriptDisabled);
            this.groupBox2.Controls.Add(this.optJavascriptEnabled);
            this.groupBox2.Location = new System.Drawing.Point(6, 6);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(373, 91);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Javascript";
            // 
            // optJavascriptAuto
            this.optJavascriptAuto.AutoSize = true;
            this.optJavascriptAuto.Checked = true;
            this.optJavascriptAuto.Location = new System.Drawing.Point(6, 19);
            this.optJavascriptAuto.Name = "optJavascriptAuto";
            this.optJavascriptAuto.Size = new System.Drawing.Size(72, 17);
            this.optJavascriptAuto.TabIndex = 0;
            this.optJavascriptAuto.TabStop = true;
            this.optJavascriptAuto.Tag = "@AUTOMATIC";
            this.optJavascriptAuto.Text = "Automatic";
            this.optJavascriptAuto.UseVisualStyleBackColor = true;
            this.optJavascriptAuto.CheckedChanged += new System.EventHandler(this.optJavascriptAuto_CheckedChanged);
            // 
            // optJavascriptDisabled
            this.optJavascriptDisabled.AutoSize = true;
            this.optJavascriptDisabled.Location = new System.Drawing.Point(6, 66);
            this.optJavascriptDisabled.Name = "optJavascriptDisabled";
            this.optJavascriptDisabled.Size = new System.Drawing.Size(117, 17);
            this.optJavascriptDisabled.TabIndex = 2;
            this.optJavascriptDisabled.Tag = "@DISABLED_ITEM% +@SCRIPT_JAVA";
            this.optJavascriptDisabled.Text = "Javascript Disabled";
            this.optJavascriptDisabled.UseVisualStyleBackColor = true;
            this.optJavascriptDisabled.CheckedChanged += new System.EventHandler(this.optJavascriptDisabled_CheckedChanged);
            // 
            // optJavascriptEnabled
            this.optJavascriptEnabled.AutoSize = true;
            this.optJavascriptEnabled.Location = new System.Drawing.Point(6, 43);
            this.optJavascriptEnabled.Name = "optJavascriptEnabled";
            this.optJavascriptEnabled.Size = new System.Drawing.Size(115, 17);
            this.optJavascriptEnabled.TabIndex = 1;
            this.optJavascriptEnabled.Tag = "@ENABLED% +@SCRIPT_JAVA";
            this.optJavascriptEnabled.Text = "Javascript Enabled";
            this.optJavascriptEnabled.UseVisualStyleBackColor = true;
            this.optJavascriptEnabled.CheckedChanged += new System.EventHandler(this.optJavascriptEnabled_CheckedChanged);
            // 
            // ReportDeskPortalSettings
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(420, 405);
            this.Controls.Add(this.panel1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "ReportDeskPortalSettings";
            this.Text = "ReportDeskPortalOptions";
            this.panel1.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            this.gbTreeOptions.ResumeLayout(false);
            this.tabControl2.ResumeLayout(false);
            this.tabPage4.ResumeLayout(false);
            this.tabPage4.PerformLayout();
            this.gbLogoSource.ResumeLayout(false);
            this.gbLogoSource.PerformLayout();
            this.gbTreeLocation.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.upDownMaxDepth)).EndInit();
            this.gbInitalTreeWidth.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.udTreeWidth)).EndInit();
            this.tabPage5.ResumeLayout(false);
            this.tabPage5.PerformLayout();
            this.gbTreeMaxSize.ResumeLayout(false);
            this.gbTreeMaxSize.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udTreeMaxSize)).EndInit();
            this.tabPage6.ResumeLayout(false);
            this.tabPage6.PerformLayout();
            this.tabPage3.ResumeLayout(false);
            this.gbRefresh.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.upDownInterval)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);

        }
		#endregion

        #region ReportDeskSettingsHandler Members

        /// <summary>
        /// Gets the settings name.
        /// </summary>
        public string GetSettingsName()
        {
            // Returns the same "@PORTAL" key as the static SettingsName, which GetSettingsTitle
            // also returns, so the name and the title are identical.
            return SettingsName;
        }
        /// <summary>Gets the settings name.</summary>
        public static string SettingsName
        {
            get
            {
                return "@PORTAL";
            }
        }


        /// <summary>
        /// Saves the settings to XML.
        /// </summary>
        /// <param name="w">The w.</param>
        public void SaveSettingsToXML(XmlTextWriter w)
        {
            // Each setting becomes one child element holding its value as text. Element names must
            // match the case labels in LoadSettingsFromXML, but order does not matter because
            // loading dispatches by name.
            w.WriteStartElement("PortalEnabled");
            // Concatenating with "" turns a bool into "True" or "False", the form that
            // Boolean.Parse reads back.
            w.WriteString("" + _portalEnabled);
            w.WriteEndElement();

            w.WriteStartElement("PortalLocation");
            // WriteString escapes characters such as < or & in the location. An empty string
            // yields an element with no text, which loading later leaves at its previous value.
            w.WriteString(_portalLocation);
            w.WriteEndElement();

            w.WriteStartElement("AllowExpandCollapse");
            w.WriteString("" + _allowExpandCollapse);
            w.WriteEndElement();

            w.WriteStartElement("DisplayChildren");
            w.WriteString("" + _displayChildren);
            w.WriteEndElement();

            w.WriteStartElement("DisplayIcons");
            w.WriteString("" + _displayIcons);
            w.WriteEndElement();

            w.WriteStartElement("DisplayTree");
            w.WriteString("" + _displayTree);
            w.WriteEndElement();

            w.WriteStartElement("LimitChildren");
            w.WriteString("" + _limitChildren);
            w.WriteEndElement();

            w.WriteStartElement("MaxDepth");
            w.WriteString("" + _maxDepth);
            w.WriteEndElement();

            w.WriteStartElement("PathToRoot");
            w.WriteString("" + _pathToRoot);
            w.WriteEndElement();

            w.WriteStartElement("LazyLoad");
            w.WriteString("" + _lazyLoad);
            w.WriteEndElement();

            w.WriteStartElement("AutoRefresh");
            w.WriteString("" + _autoRefreshEnabled);
            w.WriteEndElement();

            w.WriteStartElement("RefreshInterval");
            w.WriteString("" + _autoRefreshInterval);
            w.WriteEndElement();

            w.WriteStartElement("JavascriptSupport");
            // The enum is written as its integer; for example, a mode whose value is 2 is saved as
            // "2", and LoadSettingsFromXML casts the parsed integer straight back.
            w.WriteString("" + (int)_scriptMode);
            w.WriteEndElement();

            w.WriteStartElement("LogoSource");
            w.WriteString(_logoSource);
            w.WriteEndElement();

            w.WriteStartElement("TreeLocation");
            // Saved as the integer that also serves as cmboTreeLocation's index.
            w.WriteString("" + (int)_treeLocation);
            w.WriteEndElement();

            w.WriteStartElement("TreeResizeable");
            w.WriteString("" + _treeResizeable);
            w.WriteEndElement();

            w.WriteStartElement("InitalTreeWidth");
            w.WriteString("" + _initalTreeWidth);
            w.WriteEndElement();

            w.WriteStartElement("TreeSizeMax");
            w.WriteString("" + _treeSizeMax);
            w.WriteEndElement();

            w.WriteStartElement("AllowContextMenu");
            w.WriteString("" + _allowContextMenu);
            w.WriteEndElement();

            w.WriteStartElement("AllowSubTrees");
            w.WriteString("" + _allowSubTrees);
            w.WriteEndElement();

            w.WriteStartElement("CacheNodesOnClient");
            w.WriteString("" + _cacheNodesOnClient);
            w.WriteEndElement();

            w.WriteStartElement("ReloadOnClick");
            w.WriteString("" + _reloadOnClick);
            w.WriteEndElement();

            w.WriteStartElement("DefaultPinned");
            w.WriteString("" + _defaultPinned);
            w.WriteEndElement();  
        }

        /// <summary>
        /// Gets a value that indicates whether settings are supported by this interface.
        /// </summary>
        public bool GetSupportsSettings()
        {
            return true;
        }


        /// <summary>
        /// Loads the settings from XML.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public void LoadSettingsFromXML(XmlTextReader reader)
        {
            // The starting depth marks the enclosing element. The reader is expected to sit on
            // that element's start tag, with its setting elements one level deeper, and reading
            // stops at the end tag back at this depth. For example, starting on an enclosing
            // element at depth 1, the children are at depth 2, and the closing tag at depth 1
            // returns.
            int iDepth = reader.Depth;
            // Remembers the most recent element name so the Text node that follows can be routed
            // to the right field.
            string elementValue = "";

            while (reader.Read())
            {
                switch (reader.NodeType)
                {
                    case XmlNodeType.Element:
                        // Only the name is kept here; the value arrives as a separate Text node on
                        // a later Read.
                        elementValue = reader.Name;
                        break;
                    case XmlNodeType.EndElement:
                        // End tags of the setting elements are deeper than iDepth and are passed
                        // over; only the enclosing element's end tag stops the loop. If the stream
                        // ends first, the loop exits when Read returns false.
                        if (iDepth == reader.Depth)
                        {
                            return;
                        }
                        break;
                    case XmlNodeType.Attribute:
                        break;
                    // An element with no text, such as the one written for an empty LogoSource or
                    // PortalLocation, produces no Text node, so its field keeps whatever value it
                    // had before loading.
                    case XmlNodeType.Text:

                        // Names not listed below are ignored, so extra elements do not break
                        // loading. A listed element whose text is not a valid bool or integer
                        // makes Boolean.Parse or Int32.Parse throw, leaving the fields already
                        // read updated and the rest untouched.
                        switch (elementValue)
                        {
                            case "AllowExpandCollapse":
                                // Boolean.Parse accepts "True" or "False" in any letter case and
                                // with surrounding whitespace, which covers what SaveSettingsToXML
                                // writes.
                                _allowExpandCollapse = Boolean.Parse(reader.Value);
                                break;
                            case "DisplayChildren":
                                _displayChildren = Boolean.Parse(reader.Value);
                                break;
                            case "DisplayIcons":
                                _displayIcons = Boolean.Parse(reader.Value);
                                break;
                            case "DisplayTree":
                                _displayTree = Boolean.Parse(reader.Value);
                                break;
                            case "LimitChildren":
                                _limitChildren = Boolean.Parse(reader.Value);
                                break;
                            case "MaxDepth":
                                _maxDepth = Int32.Parse(reader.Value);
                                break;
                            case "PathToRoot":
                                _pathToRoot = Boolean.Parse(reader.Value);
                                break;
                            case "PortalEnabled":
                                _portalEnabled = Boolean.Parse(reader.Value);
                                break;
                            case "PortalLocation":
                                // Taken verbatim: the trailing slash that ApplySettingsChanges
                                // adds is not added here, so a stored value without one stays that
                                // way until the next apply.
                                _portalLocation = reader.Value;
                                break;
                            case "LazyLoad":
                                _lazyLoad = Boolean.Parse(reader.Value);
                                break;
                            case "AutoRefresh":
                                _autoRefreshEnabled = Boolean.Parse(reader.Value);
                                break;
                            case "RefreshInterval":
                                _autoRefreshInterval = Int32.Parse(reader.Value);
                                break;
                            case "JavascriptSupport":
                                // Casting an int to an enum succeeds for any integer, so the field
                                // takes whatever number the XML holds.
                                _scriptMode = (PortalJavaScriptSupport)Int32.Parse(reader.Value);
                                break;
                            case "TreeLocation":
                                // This value later becomes cmboTreeLocation.SelectedIndex, so an
                                // integer outside -1 to 1 makes LoadStoredSettingsIntoControls
                                // throw ArgumentOutOfRangeException.
                                _treeLocation = (PortalTreeLocation)Int32.Parse(reader.Value);
                                break;
                            case "LogoSource":
                                _logoSource = reader.Value;
                                break;
                            case "TreeResizeable":
                                _treeResizeable = Boolean.Parse(reader.Value);
                                break;
                            case "InitalTreeWidth":
                                _initalTreeWidth = Int32.Parse(reader.Value);
                                break;
                            case "TreeSizeMax":
                                _treeSizeMax = Int32.Parse(reader.Value);
                                break;
                            case "AllowContextMenu":
                                _allowContextMenu = Boolean.Parse(reader.Value);
                                break;
                            case "AllowSubTrees":
                                _allowSubTrees = Boolean.Parse(reader.Value);
                                break;
                            case "CacheNodesOnClient":
                                _cacheNodesOnClient = Boolean.Parse(reader.Value);
                                break;
                            case "ReloadOnClick":
                                _reloadOnClick = Boolean.Parse(reader.Value);
                                break;
                            case "DefaultPinned":
                                _defaultPinned = Boolean.Parse(reader.Value);
                                break;
                        }

                        break;

                }
            }
  
        }

        /// <summary>
        /// Gets the settings resource name.
        /// </summary>
        public string GetSettingsResourceName()
        {
            // Names an icon resource; the string is returned as is for the caller to resolve.
            return "Icons.Portal Preferences.ico";
        }

        /// <summary>
        /// Gets the settings title.
        /// </summary>
        public string GetSettingsTitle()
        {
            return ReportDeskPortalSettings.SettingsName;
        }

        /// <summary>
        /// Loads the stored settings into controls.
        /// </summary>
        public void LoadStoredSettingsIntoControls()
        {
            // Copies the committed fields into the controls. Each assignment that actually changes
            // a control's value runs that control's change handler, so this method can raise
            // SettingsChanged several times.
            chkAllowExpandCollapse.Checked = _allowExpandCollapse;
            chkDisplayChildren.Checked = _displayChildren;
            chkDisplayIcons.Checked = _displayIcons;
            chkDisplayPathToRoot.Checked = _pathToRoot;
            chkDisplayTree.Checked = _displayTree;
            chkLimitChildDepth.Checked = _limitChildren;
            // When this changes the checkbox, its handler also enables or disables the location
            // label and text box to match.
            chkPortalEnabled.Checked = _portalEnabled;
            txtPortalLocation.Text = _portalLocation;
            chkLazyLoad.Checked = _lazyLoad;
            // NumericUpDown.Value throws ArgumentOutOfRangeException outside the control's range.
            // Before this runs, _maxDepth must be 1 to 1000, _autoRefreshInterval 60 to 10000,
            // _treeSizeMax 0 to 100 and _initalTreeWidth 170 to 500; the initializers 60, 35 and
            // 235 all qualify.
            upDownMaxDepth.Value = _maxDepth;
            upDownInterval.Value = _autoRefreshInterval;
            chkAutoRefresh.Checked = _autoRefreshEnabled;
            // At most one of these three comparisons is true; if _scriptMode matches none of them,
            // all three radio buttons end up unchecked.
            optJavascriptAuto.Checked = (_scriptMode == PortalJavaScriptSupport.Auto);
            optJavascriptDisabled.Checked = (_scriptMode == PortalJavaScriptSupport.Disabled);
            optJavascriptEnabled.Checked = (_scriptMode == PortalJavaScriptSupport.Enabled);
            chkAllowContextMenu.Checked = _allowContextMenu;
            chkAllowSubTrees.Checked = _allowSubTrees;
            chkCacheNodesOnClient.Checked = _cacheNodesOnClient;
            chkDefaultPinned.Checked = _defaultPinned;
            chkReloadDisplayOnClick.Checked = _reloadOnClick;
            chkTreeResizeable.Checked = _treeResizeable;
            udTreeMaxSize.Value = _treeSizeMax;
            udTreeWidth.Value = _initalTreeWidth;
            // The enum value is used directly as the list index, relying on the constructor's item
            // order.
            cmboTreeLocation.SelectedIndex = (int)_treeLocation;
            txtLogoSource.Text = _logoSource;
        }

        /// <summary>
        /// Applys the user changes.
        /// </summary>
        public void ApplySettingsChanges()
        {
            // Copies control state into the committed fields without validating it; a blank
            // location is rejected only by CheckSettingsForApplying. Nothing here raises
            // SettingsChanged.
            _allowContextMenu = chkAllowContextMenu.Checked;
            _allowSubTrees = chkAllowSubTrees.Checked;
            _cacheNodesOnClient = chkCacheNodesOnClient.Checked;
            _defaultPinned = chkDefaultPinned.Checked;
            _initalTreeWidth = (int)udTreeWidth.Value;
            _logoSource = txtLogoSource.Text;
            _reloadOnClick = chkReloadDisplayOnClick.Checked;
            // If no item is selected, SelectedIndex is -1 and that value is cast into the field.
            _treeLocation = (PortalTreeLocation)cmboTreeLocation.SelectedIndex;
            _treeResizeable = chkTreeResizeable.Checked;
            _treeSizeMax = (int)udTreeMaxSize.Value;

            _allowExpandCollapse = chkAllowExpandCollapse.Checked;
            _displayChildren = chkDisplayChildren.Checked;
            _displayIcons = chkDisplayIcons.Checked;
            _displayTree = chkDisplayTree.Checked;
            _limitChildren = chkLimitChildDepth.Checked;
            _maxDepth = (int)upDownMaxDepth.Value;
            _pathToRoot = chkDisplayPathToRoot.Checked;
            _portalEnabled = chkPortalEnabled.Checked;
            // Guarantees a trailing slash: "reports" is stored as "reports/", while "reports/" is
            // kept unchanged. An empty box, as when the portal is disabled, is stored as "/".
            if (txtPortalLocation.Text.EndsWith("/"))
            { _portalLocation = txtPortalLocation.Text; }
            else
            { _portalLocation = txtPortalLocation.Text + "/"; }
            _lazyLoad = chkLazyLoad.Checked;

            // Radio buttons in one group allow at most one checked; if none is checked,
            // _scriptMode keeps its previous value.
            if (optJavascriptAuto.Checked)
            { _scriptMode = PortalJavaScriptSupport.Auto; }
            else if (optJavascriptDisabled.Checked)
            { _scriptMode = PortalJavaScriptSupport.Disabled; }
            else if (optJavascriptEnabled.Checked)
            { _scriptMode = PortalJavaScriptSupport.Enabled; }

            _autoRefreshEnabled = chkAutoRefresh.Checked;
            _autoRefreshInterval = (int)upDownInterval.Value;
        }

        /// <summary>
        /// Checks the current settings for save.
        /// </summary>
        public void CheckSettingsForApplying()
        {
            // Only an enabled portal needs a location. Whitespace counts as empty, so "   " trims
            // to length 0 and fails.
            if (chkPortalEnabled.Checked)
            {
                if (txtPortalLocation.Text.Trim().Length == 0)
                {
                    // The message is the translation of "@ENTER_VAL_FOR" with "@URL_ADDRESS" as
                    // its parameter, and throwing is how this method reports that the changes
                    // should not be applied.
                    throw new Exception((this.fireTranslateValue("@ENTER_VAL_FOR",new string[]{"@URL_ADDRESS"})));
                }
            }
        }

        /// <summary>
        /// Gets the settings panel.
        /// </summary>
        public Panel GetSettingsPanel()
        {
            // panel1 contains tabControl1 and, through it, every settings control, all anchored to
            // resize with the panel.
            return panel1;
        }



        /// <summary>
        /// Resets every committed field but leaves the controls alone; call
        /// LoadStoredSettingsIntoControls afterwards to show the new values. Several defaults
        /// differ from the field initializers, for instance _defaultPinned becomes true and
        /// _maxDepth becomes 10.
        /// </summary>
        public void LoadDefaultSettings()
        {
            _portalEnabled = false;
            _portalLocation = "";
            _displayTree = true;
            _displayIcons = true;
            _allowExpandCollapse = true;
            _displayChildren = true;
            _limitChildren = false;
            _lazyLoad = true;
            _maxDepth = 10;
            _pathToRoot = false;
            _autoRefreshInterval = 60;
            _autoRefreshEnabled = false;
            _scriptMode = PortalJavaScriptSupport.Auto;
            _allowContextMenu = true;
            _allowSubTrees = true;
            _cacheNodesOnClient = true;
            _defaultPinned = true;
            _initalTreeWidth = 235;
            _logoSource = "";
            _reloadOnClick = false;
            _treeLocation = PortalTreeLocation.Left;
            _treeSizeMax = 35;
            _treeResizeable = true;
        }



        #endregion

        /// <summary>
        /// CheckedChanged fires for the button being checked and for the one being unchecked, so
        /// one click in the group raises SettingsChanged twice.
        /// </summary>
        private void optJavascriptAuto_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void optJavascriptEnabled_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void optJavascriptDisabled_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkDisplayTree_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void cmboTreeLocation_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkDisplayChildren_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkLimitChildDepth_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void upDownMaxDepth_ValueChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkDisplayIcons_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkDisplayPathToRoot_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkTreeResizeable_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void udTreeWidth_ValueChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void cmboLogoPosition_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void txtLogoSource_TextChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void udTreeMaxSize_ValueChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkAllowContextMenu_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkAllowSubTrees_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkCacheNodesOnClient_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkReloadDisplayOnClick_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkDefaultPinned_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkAllowExpandCollapse_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        private void chkLazyLoad_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        /// <summary>
        /// Besides reporting the change, keeps the location label and text box enabled only while
        /// the portal is enabled; the designer starts both disabled, matching an unchecked box.
        /// </summary>
        private void chkPortalEnabled_CheckedChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
            lblPortalLocation.Enabled = chkPortalEnabled.Checked;
            txtPortalLocation.Enabled = chkPortalEnabled.Checked;
        }

        /// <summary>
        /// Runs on every keystroke, so SettingsChanged can be raised many times while a location is
        /// typed.
        /// </summary>
        private void txtPortalLocation_TextChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }

        /// <summary>
        /// The interval controls follow the checkbox, so the interval can only be edited while auto
        /// refresh is on; ApplySettingsChanges still copies the interval into its field either way.
        /// </summary>
        private void chkAutoRefresh_CheckedChanged(object sender, EventArgs e)
        {
            gbRefresh.Enabled = chkAutoRefresh.Checked;
            upDownInterval.Enabled = chkAutoRefresh.Checked;

            this.fireSettingsChanged();
        }

        private void upDownInterval_ValueChanged(object sender, EventArgs e)
        {
            this.fireSettingsChanged();
        }
      
    }
}
