/*
 * A dialog that hosts a ctlOverviewHTML and fills it either with a listing of one tree node
 * through DisplayList, or with the effective permissions of an authorization object through
 * Display, depending on which constructor is called. Every constructor runs InitializeComponent
 * first, because pnl_main exists only after it. Each then builds the overview control, sets the
 * caption from a localized resource, and creates a PersistWindowState last. Load localizes the OK
 * button, and FormClosed calls DeleteTempFile on the overview.
 */
using System;

using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using Torvodex.Common.Resources;
using AlnoLix.Resource;
using AlnoLix.Tree;


namespace AlnoLix.Controls
{
	/// <summary>
	/// Summary description for frm_listing.
	/// </summary>
	public class frmListing : System.Windows.Forms.Form
	{
		/// <summary>
		/// Never assigned by InitializeComponent, so it stays null and Dispose passes straight on
		/// to the base class.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private Panel pnl_main    = null;
		private Button btnOK      = null;
		private GroupBox groupBox1= null;
		private Panel plnButton   = null;
		/// <summary>
		/// One overview control per form, created by each constructor. The FormClosed handler
		/// dereferences it, so every construction path must set it.
		/// </summary>
		private ctlOverviewHTML m_Overview;
		/// <summary>
		/// Held for the form's lifetime and created only after the content and the caption are in
		/// place.
		/// </summary>
		private PersistWindowState m_PersistControlState = null;

		/// <summary>
		/// Listing of the root node. The caption shows the fixed text COS in brackets instead of a
		/// node name.
		/// </summary>
		public frmListing(Root root)
		{
			this.InitializeComponent();
			
			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			// The control is docked to fill pnl_main and added to it before DisplayList renders
			// the content.
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList(root);
			
			this.SetListingText ("COS");

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(Root root, ArrayList authObjectIDs)
		{
			this.InitializeComponent();
			
			m_Overview = new ctlOverviewHTML();
			// The ID list is handed over before DisplayList, so it is already in place when the
			// listing is built. Every overload with authObjectIDs follows this order.
			m_Overview.AuthObjectIDs = authObjectIDs;
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList(root);
			
			this.SetListingText ("COS");

			m_PersistControlState = new PersistWindowState(this , false);
		}



		/// <summary>
		/// Management listing: the only overload whose caption carries no name in brackets.
		/// </summary>
		public frmListing(AlnoLix.Tree.SsoManagement management)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (management);

			this.SetSecurityText ();

			m_PersistControlState = new PersistWindowState(this , false);
		}

		/// <summary>
		/// The project, alea, reporting, consolidation, vf, folder and report overloads below
		/// differ only in the node passed to DisplayList. Each of them also uses that node's Name
		/// for the caption.
		/// </summary>
		public frmListing(Project project)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (project);

			this.SetListingText (project.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		/// <summary>
		/// Same as the project overload above, plus the authorization ID list given to the overview
		/// before rendering.
		/// </summary>
		public frmListing(Project project, ArrayList authObjectIDs)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			m_Overview.AuthObjectIDs = authObjectIDs;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (project);

			this.SetListingText (project.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(Alea alea)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (alea);

			this.SetListingText (alea.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(Alea alea, ArrayList authObjectIDs)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			m_Overview.AuthObjectIDs = authObjectIDs;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (alea);

			this.SetListingText (alea.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(Reporting reporting)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (reporting);

			this.SetListingText (reporting.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}
		
		/// <summary>
		/// The caption comes from consolidation.Name, so a null argument fails in DisplayList or at
		/// the caption.
		/// </summary>
		public frmListing(ApplicationBookingStore consolidation)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (consolidation);

			this.SetListingText (consolidation.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(VisualFramework vf)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (vf);

			this.SetListingText (vf.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		/// <summary>
		/// The overloads from here to the CreateHTMLControl helper pair each node type with an
		/// authObjectIDs list, using the same order as the project variant.
		/// </summary>
		public frmListing(Reporting reporting, ArrayList authObjectIDs)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			m_Overview.AuthObjectIDs = authObjectIDs;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (reporting);

			this.SetListingText (reporting.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}
		
		public frmListing(ApplicationBookingStore consolidation, ArrayList authObjectIDs)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			m_Overview.AuthObjectIDs = authObjectIDs;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (consolidation);

			this.SetListingText (consolidation.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(VisualFramework vf, ArrayList authObjectIDs)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			m_Overview.AuthObjectIDs = authObjectIDs;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (vf);

			this.SetListingText (vf.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(ReportingFolder folder)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (folder);

			this.SetListingText (folder.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(ReportingFolder folder, ArrayList authObjectIDs)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			m_Overview.AuthObjectIDs = authObjectIDs;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (folder);

			this.SetListingText (folder.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(ReportingReport report)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (report);

			this.SetListingText (report.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing(ReportingReport report, ArrayList authObjectIDs)
		{
			this.InitializeComponent();

			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.Fill;
			m_Overview.AuthObjectIDs = authObjectIDs;
			pnl_main.Controls.Add(m_Overview);
			m_Overview.DisplayList (report);

			this.SetListingText (report.Name);

			m_PersistControlState = new PersistWindowState(this , false);
		}

		/// <summary>
		/// Used only by the constructors that take an AuthorizationObject. Instead of docking, it
		/// places the control with a 2-pixel margin inside pnl_main and anchors all four sides, so
		/// the margin holds while the form resizes. For example, a 400x300 panel gives a control at
		/// (2,2) sized 396x296. This reads pnl_main's size, so InitializeComponent must have run
		/// first.
		/// </summary>
		private void CreateHTMLControl()
		{
			m_Overview = new ctlOverviewHTML();
			m_Overview.Dock = DockStyle.None;
			m_Overview.Top     = 2;
			m_Overview.Left    = 2;
			m_Overview.Height = pnl_main.Height - 4;
			m_Overview.Width  = pnl_main.Width  - 4;
			m_Overview.Anchor  = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			pnl_main.Controls.Add(m_Overview);
		}


		/// <summary>
		/// Effective-permission view of a single authorization object. The caption uses the
		/// object's name, not a node name.
		/// </summary>
		public frmListing 
				(AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}

		/// <summary>
		/// The two-argument overloads from here on pass both the node and the authorization object
		/// to Display. Their caption always names the authorization object.
		/// </summary>
		public frmListing 
				(Reporting reporting, AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (reporting, authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}
		
		public frmListing 
			(ApplicationBookingStore consolidation, AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (consolidation, authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing 
			(VisualFramework vf, AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (vf, authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing 
				(ReportingFolder folder, AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (folder, authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing 
				(Alea alea, AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (alea, authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing 
				(ReportingReport report, AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (report, authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}

		public frmListing 
				(Project project, AuthorizationObject authorizationObject)
		{
			this.InitializeComponent();

			this.CreateHTMLControl();

			m_Overview.Display (project, authorizationObject);
			this.SetOverViewText ( authorizationObject.Name );

			m_PersistControlState = new PersistWindowState(this , false);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void Localize()
		{
			// Runs on Load, after the resources applied in InitializeComponent, so this localized
			// text replaces the button's resource text.
			this.btnOK.Text = StringResource.Singleton.GetString ("Btn_OK" );
		}

		private void SetSecurityText ()
		{
			// Used only by the management overload; the caption is the bare resource text.
			this.Text = StringResource.Singleton.GetString ("Cap_Security_Listing" );
		}

		private void SetOverViewText ( String  sIn)
		{
			// For example, sIn "Sales" gives the Cap_Permission_Effective text followed by "
			// [Sales]".
			this.Text = StringResource.Singleton.GetString ("Cap_Permission_Effective" )
							+ " ["+sIn+"]";
		}

		private void SetListingText ( String  sIn)
		{
			// Same format as the effective caption, but with the Cap_Permission_Listing text, so
			// listing and permission windows can be told apart.
			this.Text = StringResource.Singleton.GetString ("Cap_Permission_Listing" )
							+ " ["+sIn+"]";
		}

		#region Event Hander Section

		private void frmEffectivePermission_Load(object sender, System.EventArgs e)
		{
			// Wired to Load in InitializeComponent, so the button text is set just before the form
			// is first shown.
			this.Localize ();
		}

		private void frmEffectivePermission_FormClosed(object sender, FormClosedEventArgs e)
		{
			// Removes the temporary file kept by the overview. It relies on m_Overview having been
			// set by the constructor.
			m_Overview.DeleteTempFile ();
		}


		#endregion Event Hander Section

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmListing));
			this.pnl_main = new System.Windows.Forms.Panel();
			this.btnOK = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.plnButton = new System.Windows.Forms.Panel();
			this.SuspendLayout();
			//
			// pnl_main
			//
			resources.ApplyResources(this.pnl_main, "pnl_main");
			this.pnl_main.BackColor = System.Drawing.SystemColors.Window;
			this.pnl_main.Name = "pnl_main";
			//
			// btnOK
			//
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnOK.Name = "btnOK";
			//
			// groupBox1
			//
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			//
			// plnButton
			//
			resources.ApplyResources(this.plnButton, "plnButton");
			this.plnButton.Name = "plnButton";
			//
			// frmListing
			//
			this.AcceptButton = this.btnOK;
            this.AutoScaleMode = AutoScaleMode.None;
			this.CancelButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.pnl_main);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.plnButton);
			MaximizeBox = false;
			MinimizeBox = false;
			this.Name = "frmListing";
			this.ShowIcon = false;
			ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
			FormClosed += new FormClosedEventHandler(this.frmEffectivePermission_FormClosed);
			this.Load += new System.EventHandler(this.frmEffectivePermission_Load);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
