/*
 * The product step of the user import wizard. It lists products from the shared UserImport object
 * in a drop-down and offers check boxes for the kinds of user data to import. Load fills the
 * controls from UserImport, and dataGet writes the choices back, so the host must call dataGet
 * before reading currentProduct, getUsers, getProfiles or getRemote.
 */
namespace Agora.Setup
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Agora.Engine;
	using Agora.Gateway;

	public class ctlUserImportWizardProduct : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Label lblProduct;
		private System.Windows.Forms.ComboBox cmbProduct;
		private System.Windows.Forms.GroupBox gpOptions;
		private System.Windows.Forms.CheckBox chkUserNames;
		private System.Windows.Forms.CheckBox chkUserProfiles;
		private System.Windows.Forms.CheckBox chkRemoteUsers;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Shared wizard state: read when the page loads and written by dataGet, so other pages see
		/// the same values.
		/// </summary>
		private UserImport oUserImport;
		private csCulture oCulture;


		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.lblProduct = new System.Windows.Forms.Label();
			this.cmbProduct = new System.Windows.Forms.ComboBox();
			this.gpOptions = new System.Windows.Forms.GroupBox();
			this.chkRemoteUsers = new System.Windows.Forms.CheckBox();
			this.chkUserProfiles = new System.Windows.Forms.CheckBox();
			this.chkUserNames = new System.Windows.Forms.CheckBox();
			this.gpOptions.SuspendLayout();
			this.SuspendLayout();
			// 
			// lblProduct
			// 
			this.lblProduct.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.lblProduct.Location = new System.Drawing.Point(16, 8);
			this.lblProduct.Name = "lblProduct";
			this.lblProduct.Size = new System.Drawing.Size(256, 16);
			this.lblProduct.TabIndex = 0;
			this.lblProduct.Tag = "@PRODUCT";
			this.lblProduct.Text = "Product";
			// 
			// cmbProduct
			// 
			this.cmbProduct.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.cmbProduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbProduct.Location = new System.Drawing.Point(16, 32);
			this.cmbProduct.Name = "cmbProduct";
			this.cmbProduct.Size = new System.Drawing.Size(264, 19);
			this.cmbProduct.TabIndex = 1;
			// 
			// gpOptions
			// 
			this.gpOptions.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.gpOptions.Controls.Add(this.chkRemoteUsers);
			this.gpOptions.Controls.Add(this.chkUserProfiles);
			this.gpOptions.Controls.Add(this.chkUserNames);
			this.gpOptions.Location = new System.Drawing.Point(16, 80);
			this.gpOptions.Name = "gpOptions";
			this.gpOptions.Size = new System.Drawing.Size(264, 104);
			this.gpOptions.TabIndex = 2;
			this.gpOptions.TabStop = false;
			this.gpOptions.Tag = "@CREATE";
			this.gpOptions.Text = "groupBox1";
			// 
			// chkRemoteUsers
			// 
			this.chkRemoteUsers.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.chkRemoteUsers.Location = new System.Drawing.Point(16, 72);
			this.chkRemoteUsers.Name = "chkRemoteUsers";
			this.chkRemoteUsers.Size = new System.Drawing.Size(232, 16);
			this.chkRemoteUsers.TabIndex = 2;
			this.chkRemoteUsers.Tag = "@USER_REMOTE_S";
			this.chkRemoteUsers.Text = "checkBox3";
			this.chkRemoteUsers.Visible = false;
			// 
			// chkUserProfiles
			// 
			this.chkUserProfiles.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.chkUserProfiles.Location = new System.Drawing.Point(16, 48);
			this.chkUserProfiles.Name = "chkUserProfiles";
			this.chkUserProfiles.Size = new System.Drawing.Size(232, 16);
			this.chkUserProfiles.TabIndex = 1;
			this.chkUserProfiles.Tag = "@USER_PROFILES";
			this.chkUserProfiles.Text = "checkBox2";
			// 
			// chkUserNames
			// 
			this.chkUserNames.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.chkUserNames.Location = new System.Drawing.Point(16, 24);
			this.chkUserNames.Name = "chkUserNames";
			this.chkUserNames.Size = new System.Drawing.Size(232, 16);
			this.chkUserNames.TabIndex = 0;
			this.chkUserNames.Tag = "@USER_NAMES";
			this.chkUserNames.Text = "checkBox1";
			// 
			// ctlUserImportWizardProduct
			// 
			this.AutoScroll = true;
			this.AutoScrollMinSize = new System.Drawing.Size(296, 208);
			this.Controls.Add(this.gpOptions);
			this.Controls.Add(this.cmbProduct);
			this.Controls.Add(this.lblProduct);
			this.Name = "ctlUserImportWizardProduct";
			this.Size = new System.Drawing.Size(296, 208);
			this.gpOptions.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// Construction failures are caught and their message is put in err, which keeps the
		/// caller's value when nothing throws.
		/// </summary>
		public ctlUserImportWizardProduct(UserImport oUserImport, ref string err)
		{
			try
			{
				InitializeComponent();
				this.oUserImport = oUserImport;
				this.oCulture = oUserImport.oCulture;

				// Data is loaded on Load rather than here, so the list reflects UserImport when
				// the page is first shown, not when it is built.
				this.Load+=new EventHandler(ctlUserImportWizardProduct_Load);
				this.Dock = DockStyle.Fill;
			}
			catch(Exception ex)
			{
				err = ex.Message;
			}
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				this.Load-=new EventHandler(ctlUserImportWizardProduct_Load);
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void ctlUserImportWizardProduct_Load(object sender, EventArgs e)
		{
			populateData();
		}

		public void dataGet()
		{
			// With nothing selected, for example when the product list is empty, currentProduct
			// becomes an empty string rather than null.
			if ( cmbProduct.SelectedItem == null ) {
				oUserImport.currentProduct = "";
			} else {
				oUserImport.currentProduct = ((ProductListItem) cmbProduct.SelectedItem).CODE;
			}
			oUserImport.getUsers = chkUserNames.Checked;
			oUserImport.getProfiles = chkUserProfiles.Checked;
			// The box is hidden and cleared just before it is read, so getRemote is always stored
			// as false.
			chkRemoteUsers.Checked = false;
			oUserImport.getRemote = chkRemoteUsers.Checked;


		}


		private void populateData()
		{
			// populate the product list
			cmbProduct.Items.Clear();
			// The list is rebuilt each time, and the entry whose Code equals currentProduct is
			// preselected: with codes A, B, C and currentProduct "B", index 1 is chosen. If
			// several codes match, the last one wins; with no match nothing is selected.
			csDtoProductItem[] products = oUserImport.getProductList();
			for (int i = 0 ; i < products.Length ; i++)
			{
				cmbProduct.Items.Add(new ProductListItem(products[i].Code, products[i].Description));
				// DISPLAY names the ProductListItem property that the combo shows as item text.
				cmbProduct.DisplayMember = "DISPLAY";

				if (products[i].Code == oUserImport.currentProduct) {
					cmbProduct.SelectedIndex = i;
				}
			}
			chkUserNames.Checked = oUserImport.getUsers;
			chkUserProfiles.Checked = oUserImport.getProfiles;
			chkRemoteUsers.Checked = false;

		}

	}


	/// <summary>
	/// Pairs a product code with its description, so the combo can show one while dataGet returns
	/// the other.
	/// </summary>
	public class ProductListItem
	{
		/// <summary>
		/// Product list code
		/// </summary>
		public string CODE { 
			get { return code;}
			set { code = value; }
		}

		/// <summary>
		/// Product list display
		/// </summary>
		public string DISPLAY { 
			get { return display;}
			set { display = value; }
		}

		private string code = "";
		private string display = "";

		/// <summary>
		/// Create a drop down (combo) list item
		/// </summary>
		public ProductListItem(string code, string display)
		{
			this.code = code;
			this.display = display;
		}
	}
}
