using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Gateway;

namespace Agora.Setup
{
	/// <summary>
	/// Form for allocating users to products, modules and applications.
	/// </summary>
	public class frmUserAllocation : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TreeView tvProducts;
		private System.Windows.Forms.ListBox lvUnallocated;
		private System.Windows.Forms.ListBox lvAllocated;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		private System.Windows.Forms.Label lblAllocationMaxValue;
		private System.Windows.Forms.Label lblAllocationMax;
		private System.Windows.Forms.Label lblAllocationCountLeft;
		private System.Windows.Forms.Label lblAllocationCountValue;
		private UserAllocation oAllocation;
		private Serialisation oSerialisation;
		private System.Windows.Forms.ContextMenu menuUnallocated;
		private System.Windows.Forms.ContextMenu menuAllocated;
		private System.Windows.Forms.Button cmdClose;

		private void InitializeComponent() 
		{
			this.tvProducts = new System.Windows.Forms.TreeView();
			this.lvUnallocated = new System.Windows.Forms.ListBox();
			this.menuUnallocated = new System.Windows.Forms.ContextMenu();
			this.lvAllocated = new System.Windows.Forms.ListBox();
			this.menuAllocated = new System.Windows.Forms.ContextMenu();
			this.lblAllocationCountLeft = new System.Windows.Forms.Label();
			this.lblAllocationCountValue = new System.Windows.Forms.Label();
			this.lblAllocationMaxValue = new System.Windows.Forms.Label();
			this.lblAllocationMax = new System.Windows.Forms.Label();
			this.cmdClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// tvProducts
			// 
			this.tvProducts.Location = new System.Drawing.Point(8, 8);
			this.tvProducts.Name = "tvProducts";
			this.tvProducts.Size = new System.Drawing.Size(160, 304);
			this.tvProducts.TabIndex = 0;
			// 
			// lvUnallocated
			// 
			this.lvUnallocated.AllowDrop = true;
			this.lvUnallocated.ContextMenu = this.menuUnallocated;
			this.lvUnallocated.Location = new System.Drawing.Point(184, 8);
			this.lvUnallocated.Name = "lvUnallocated";
			this.lvUnallocated.Size = new System.Drawing.Size(128, 303);
			this.lvUnallocated.TabIndex = 1;
			// 
			// lvAllocated
			// 
			this.lvAllocated.AllowDrop = true;
			this.lvAllocated.ContextMenu = this.menuAllocated;
			this.lvAllocated.Location = new System.Drawing.Point(328, 8);
			this.lvAllocated.Name = "lvAllocated";
			this.lvAllocated.Size = new System.Drawing.Size(128, 303);
			this.lvAllocated.TabIndex = 2;
			// 
			// lblAllocationCountLeft
			// 
			this.lblAllocationCountLeft.Location = new System.Drawing.Point(5, 315);
			this.lblAllocationCountLeft.Name = "lblAllocationCountLeft";
			this.lblAllocationCountLeft.Size = new System.Drawing.Size(192, 16);
			this.lblAllocationCountLeft.TabIndex = 3;
			this.lblAllocationCountLeft.Tag = "@DISK_REMAINING";
			this.lblAllocationCountLeft.Text = "lblAllocationCountLeft";
			// 
			// lblAllocationCountValue
			// 
			this.lblAllocationCountValue.Location = new System.Drawing.Point(205, 315);
			this.lblAllocationCountValue.Name = "lblAllocationCountValue";
			this.lblAllocationCountValue.Size = new System.Drawing.Size(72, 16);
			this.lblAllocationCountValue.TabIndex = 4;
			this.lblAllocationCountValue.Text = "0";
			this.lblAllocationCountValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblAllocationMaxValue
			// 
			this.lblAllocationMaxValue.Location = new System.Drawing.Point(205, 339);
			this.lblAllocationMaxValue.Name = "lblAllocationMaxValue";
			this.lblAllocationMaxValue.Size = new System.Drawing.Size(72, 16);
			this.lblAllocationMaxValue.TabIndex = 6;
			this.lblAllocationMaxValue.Text = "0";
			this.lblAllocationMaxValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblAllocationMax
			// 
			this.lblAllocationMax.Location = new System.Drawing.Point(5, 339);
			this.lblAllocationMax.Name = "lblAllocationMax";
			this.lblAllocationMax.Size = new System.Drawing.Size(192, 16);
			this.lblAllocationMax.TabIndex = 5;
			this.lblAllocationMax.Tag = "@MAXIMUM";
			this.lblAllocationMax.Text = "lblAllocationMax";
			// 
			// cmdClose
			// 
			this.cmdClose.Location = new System.Drawing.Point(358, 327);
			this.cmdClose.Name = "cmdClose";
			this.cmdClose.Size = new System.Drawing.Size(98, 25);
			this.cmdClose.TabIndex = 7;
			this.cmdClose.Tag = "@CLOSE";
			this.cmdClose.Text = "cmdClose";
			this.cmdClose.UseVisualStyleBackColor = true;
			this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
			// 
			// frmUserAllocation
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(472, 364);
			this.Controls.Add(this.cmdClose);
			this.Controls.Add(this.lblAllocationMaxValue);
			this.Controls.Add(this.lblAllocationMax);
			this.Controls.Add(this.lblAllocationCountValue);
			this.Controls.Add(this.lblAllocationCountLeft);
			this.Controls.Add(this.lvAllocated);
			this.Controls.Add(this.lvUnallocated);
			this.Controls.Add(this.tvProducts);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Name = "frmUserAllocation";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "@USERS_ALLOC";
			this.Text = "frmUserAllocation";
			this.ResumeLayout(false);

		}

		private string initialSelection = "";

		/// <summary>
		/// Initialises a new instance of the <see cref="frmUserAllocation"/> class.
		/// </summary>
		/// <param name="allocationClass">The allocation class.</param>
		/// <param name="serialClass">The serial class.</param>
		public frmUserAllocation(UserAllocation allocationClass, Serialisation serialClass)
		{
			// Designer controls must exist before the handlers below are attached and before the
			// icon is set on the form.
			InitializeComponent();
			oAllocation = allocationClass;
			oSerialisation = serialClass;
			this.Icon= oAllocation.icon;
			// The form subscribes to the shared allocation object, so it must unsubscribe in
			// Dispose or the allocation object keeps this form alive and keeps calling
			// refreshUserList on it.
			oAllocation.allocationListChanged += new AllocationListEventHandler(this.oAllocation_allocationListChanged);
			this.tvProducts.AfterSelect += new TreeViewEventHandler(this.tvProducts_AfterSelect);
			this.Load += new System.EventHandler(this.frmUserAllocation_Load);
			this.lvAllocated.DoubleClick +=new EventHandler(lvAllocated_DoubleClick);
			this.lvUnallocated.DoubleClick +=new EventHandler(lvUnallocated_DoubleClick);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Detaching the allocation event matters most here: oAllocation outlives the form,
				// and a stale handler would touch disposed list boxes.
				oAllocation.allocationListChanged -= new AllocationListEventHandler(this.oAllocation_allocationListChanged);
				this.tvProducts.AfterSelect -= new TreeViewEventHandler(this.tvProducts_AfterSelect);
				this.lvAllocated.DoubleClick -=new EventHandler(lvAllocated_DoubleClick);
				this.lvUnallocated.DoubleClick -=new EventHandler(lvUnallocated_DoubleClick);
				this.Load -= new System.EventHandler(this.frmUserAllocation_Load);
				if (components != null) 
			{
				components.Dispose();
			}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Handles the Load event of the frmUserAllocation control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void frmUserAllocation_Load(object sender, System.EventArgs e)
		{
			string err = "";
			// Menus are built before the tree is loaded because loading may set an initial
			// selection, which fires AfterSelect and fills the lists.
			buildMenus(this.menuAllocated, this.menuUnallocated);
			// Any error from loading is held in err and not shown to the user.
			loadProductTable(this.tvProducts, ref err);
			if (err != "") {};
		}

		/// <summary>
		/// Set's the inital selection.
		/// </summary>
		/// <param name="productCode">The product code.</param>
		public void setInitialSelection(string productCode)
		{
			// Must be called before the form loads; the value is only read while the tree is built
			// in the Load handler.
			initialSelection = productCode;
		}
		#region Boss methods

		/// <summary>
		/// Builds the menus.
		/// </summary>
		/// <param name="ma">The ma.</param>
		/// <param name="mu">The mu.</param>
		private void buildMenus(ContextMenu ma, ContextMenu mu)
		{
			MenuItem mi;
			mi = new MenuItem(oAllocation.oCulture.TransMesPlus("@ALLOCATE"));
			// The menu items reuse the double-click handlers, so the menu and double-click always
			// act on the same selected user.
			mi.Click +=new EventHandler(this.lvUnallocated_DoubleClick);
			mu.MenuItems.Add(mi);
			mi = new MenuItem(oAllocation.oCulture.TransMesPlus("@UNALLOCATE"));
			mi.Click +=new EventHandler(this.lvAllocated_DoubleClick);
			ma.MenuItems.Add(mi);

		}

		/// <summary>
		/// Loads the product table.
		/// </summary>
		/// <param name="tv">The tv.</param>
		/// <param name="err">The err.</param>
		private void loadProductTable(System.Windows.Forms.TreeView tv, ref string err)
		{
			err = "";
			try
			{
				tv.Nodes.Clear();

				// attempt to load the product list
				Engine.csDtoProductItem[] oDto = oAllocation.getProductList(ref err);

				// bugger it
				if (err != "")
					return;

				// handlebuild
				for (int k = 0; k < oDto.Length; k++)
				{
					// Each visible product becomes a root node whose tag is just the product code,
					// so tags at the root have no slash.
					if (oDto[k].IsVisible)
					{
						string pcode = oDto[k].Code;
						TreeNode tnP = new TreeNode(pcode);
						tnP.Tag = oDto[k].Code;
							tv.Nodes.Add(tnP);
									
						//if the product is really multiproduct, need to create a different structure

						if (oDto[k].Modules.Item.Length > 1)
						{
							for (int j = 0; j < oDto[k].Modules.Item.Length; j++)
							{
								// Modules flagged UserAllocSuppress get no node at all.
								if (!oDto[k].Modules.Item[j].UserAllocSuppress)
								{
									bool manual=false;

									// Modules marked for manual allocation get no node, nor do the
									// two listed application kinds when their serial key is empty.
									// All other kinds fall through with manual false and are
									// listed.
									switch (oDto[k].Modules.Item[j].MapsToApplication)
									{
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_MANUAL_ALLOC:
											manual=true;
											break;
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_DEALERBOSS:
											if(oDto[k].Modules.Item[j].SerialKey=="") //Since serial key will not contain anything for Dealer Boss
											{
												manual=true;
											}
											break;
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_BOSS:
											if(oDto[k].Modules.Item[j].SerialKey=="") //Since serial key will not contain anything for Boss
											{
												manual=true;
											}
											break;
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_FILE_SYS:
											break;
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_DATA_TRANSFER:
											break;
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_SFA:
											break;
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_SIGNALLING:
											break;
										case Engine.csEngineConstants.LS_APPLICATION.LS_APP_MAXMASTER:
											break;
									}

									//If this is a manual user allocation then no further nodes required
									if(manual==false)	
									{
										TreeNode tnM = new TreeNode(oDto[k].Modules.Item[j].Description);
										// The -1 application id makes setCurrentApp take the
										// module's own MapsToApplication for primary products.
										tnM.Tag = oDto[k].Code + "/" +  Convert.ToString(oDto[k].Modules.Item[j].ModuleId) + "/" + "-1";
										tnP.Nodes.Add(tnM);
									}
								}
							}
						}
						else
						{

							// Only the first module is read here; the Application array index is
							// treated as the LS_APPLICATION value.
							Engine.csDtoProductModuleItem oModule = oDto[k].Modules.Item[0];
							for (int l = 0; l < oModule.Application.Length; l++)
							{
								TreeNode tnApp=null;
								// Only four application kinds get a node; for any other index
								// tnApp stays null and is skipped.
								switch (((Engine.csEngineConstants.LS_APPLICATION)l))
								{
									case Engine.csEngineConstants.LS_APPLICATION.LS_APP_EXCEL:
										tnApp =new TreeNode(oAllocation.oCulture.TransMesPlus("@EXCEL"));
										break;
									case Engine.csEngineConstants.LS_APPLICATION.LS_APP_WORD:
										tnApp =new TreeNode(oAllocation.oCulture.TransMesPlus("@WORD_MS"));
										break;
									case Engine.csEngineConstants.LS_APPLICATION.LS_APP_VISION_INSTALL:
										tnApp =new TreeNode(oAllocation.oCulture.TransMesPlus("@VISION_EXEC"));
										break;
									case Engine.csEngineConstants.LS_APPLICATION.LS_APP_BGT:
										tnApp =new TreeNode(oAllocation.oCulture.TransMesPlus("@BGT_CAPTION1"));
										break;
								}
								if (tnApp != null)
								{
									// For example, product "ABC" and application index 3 give the
									// tag "ABC/3".
									tnApp.Tag = tnP.Tag + "/" + Convert.ToString(l);
									tnP.Nodes.Add(tnApp);
								}
							}
						}
					}
				}	
				
				// do any initial selection
				if (initialSelection != "")
				{
					// Only root (product) nodes are matched, by exact tag. If several roots match,
					// the last one wins.
					for (int i = 0; i < tv.Nodes.Count; i++)
					{
						string iCode = tv.Nodes[i].Tag as string;
						if (iCode == initialSelection)
							tv.SelectedNode = tv.Nodes[i];
					}
				}
			}
			catch (Exception e)
			{
				// Exceptions are turned into err, so a half-built tree can remain on screen.
				err = e.Message;
			}
		}


		/// <summary>
		/// Refreshes the user list.
		/// </summary>
		/// <param name="unAllocated">The unallocated.</param>
		/// <param name="allocated">The allocated.</param>
		private void refreshUserList(ListBox unAllocated, ListBox allocated)
		{
			string err = "";
			unAllocated.Items.Clear();
			allocated.Items.Clear();

			// With nothing selected the lists stay empty and the seat labels keep their old
			// values.
			if (tvProducts.SelectedNode == null)
				return;
			
			// The second call overwrites err, so an error from the first call is lost. A null list
			// would throw here, and this method has no catch.
			string[] allocList = oAllocation.getAllocatedUserList(ref err);
			string[] unAllocList = oAllocation.getUnallocatedUserList(ref err);

			for (int x = 0; x < allocList.Length; x++)
				allocated.Items.Add(allocList[x]);

			for (int x = 0; x < unAllocList.Length; x++)
				unAllocated.Items.Add(unAllocList[x]);

			// For concurrent modules the allocation object reports 999 seats left.
			lblAllocationCountValue.Text = Convert.ToString(oAllocation.getUsersLeft());
			lblAllocationMaxValue.Text = Convert.ToString(oAllocation.getMaximumUsers());
		}

		/// <summary>
		/// Loads the users list.
		/// </summary>
		/// <param name="unAllocated">The unallocated.</param>
		/// <param name="allocated">The allocated.</param>
		/// <param name="err">The err.</param>
		private void loadUsersList(ListBox unAllocated, ListBox allocated, ref string err)
		{
			// This method, not refreshUserList, switches the current product, module and
			// application; refreshUserList only redraws the cached lists.
			err = "";
			try
			{
                
				unAllocated.Items.Clear();
				allocated.Items.Clear();
                
				//If there are not modules or modules under the treeview
				if (tvProducts.SelectedNode == null)
					return;

				//set some defaults
				string productCode="";
				short moduleID = 0;
				short appID = 0;

				//grab the table / module path
				string path = tvProducts.SelectedNode.FullPath;
                
				//split so we know exactly how far down the tree it goes
				int desc = path.Split(tvProducts.PathSeparator.ToCharArray()).Length;

				if (desc == 0)
					return;

				if (desc == 1)	//There are is only 1 module / Multiple applications
					return;

				// For three parts, "code/module/app" comes from a multi-module product. For two
				// parts, "code/app" comes from a single-module product, and that module is assumed
				// to have id 1.
				if (((string)tvProducts.SelectedNode.Tag).Split('/').Length > 2)
				{	//Clear Product,ModuleID and AppID
					productCode = ((string)tvProducts.SelectedNode.Tag).Split('/')[0];
					moduleID  = Convert.ToInt16(((string)tvProducts.SelectedNode.Tag).Split('/')[1]);
					appID  = Convert.ToInt16(((string)tvProducts.SelectedNode.Tag).Split('/')[2]);
				}
				else
				{	//Multiple Modules / Single application
					productCode = ((string)tvProducts.SelectedNode.Tag).Split('/')[0];
					moduleID = 1;
					appID  = Convert.ToInt16(((string)tvProducts.SelectedNode.Tag).Split('/')[1]);
				}

				// The returned module and its err are not used; err is reset by setCurrentApp on
				// the next line.
				Engine.csDtoProductModuleItem oModule = oSerialisation.getProductModule(productCode, moduleID, ref err);
            				
				oAllocation.setCurrentApp(productCode, moduleID, (Engine.csEngineConstants.LS_APPLICATION) appID, ref err);
				if (err != "")
				{
					// The underlying message is replaced by a generic one naming the product code.
					err = oAllocation.oCulture.TransMes("@DRE_T_TARGERR", productCode, "", "", "");
					return;
				}
				
				// retrieve the lists
				string[] allocList = oAllocation.getAllocatedUserList(ref err);
				string[] unAllocList = oAllocation.getUnallocatedUserList(ref err);

				// no error; add the items to the listbox
				if (err != "")
					return;
				for (int x = 0; x < allocList.Length; x++)
					allocated.Items.Add(allocList[x]);

				for (int x = 0; x < unAllocList.Length; x++)
					unAllocated.Items.Add(unAllocList[x]);

				lblAllocationCountValue.Text = Convert.ToString(oAllocation.getUsersLeft());
				lblAllocationMaxValue.Text = Convert.ToString(oAllocation.getMaximumUsers());

			}
			catch (Exception e)
			{
				err = e.Message;
			}
		}
		#endregion

		//Tree view events
		#region TreeView events

		/// <summary>
		/// Handles the AfterSelect event of the TreeView control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.Windows.Forms.TreeViewEventArgs"/> instance containing the event data.</param>
		private void tvProducts_AfterSelect(object sender, TreeViewEventArgs e)
		{
			string err = "";
			this.loadUsersList(lvUnallocated, lvAllocated, ref err);
			// Errors from the load are held in err and not reported.
			if (err != "") {};
		}

		#endregion


		// Listview Events
		#region Listview events 

		/// <summary>
		/// Handles the DoubleClick event of the lvAllocated control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void lvAllocated_DoubleClick(object sender, EventArgs e)
		{
			string err = "";
			if (lvAllocated.SelectedItem != null)
				oAllocation.setUserAllocation((string)lvAllocated.SelectedItem, false, ref err);
		}

		/// <summary>
		/// Handles the DoubleClick event of the lvUnallocated control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void lvUnallocated_DoubleClick(object sender, EventArgs e)
		{
			string err = "";
			if (lvUnallocated.SelectedItem != null)
				oAllocation.setUserAllocation((string)lvUnallocated.SelectedItem, true, ref err);
		}

		/// <summary>
		/// Handles the Click event of the cmdClose control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void cmdClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
			// After Close, Dispose is also called so the allocation event handler is detached even
			// when the form was shown modelessly.
			this.Dispose();
		}

		#endregion


		// Event Handler
		#region Event handlers

		// Class events 
		#region UserAllocation
		/// <summary>
		/// Handles the allocationListChanged event of the oAllocation object.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		private void oAllocation_allocationListChanged(object sender)
		{
			// Only redraws from the cached lists in oAllocation; it does not reselect the product
			// or refetch from the gateway.
			refreshUserList(this.lvUnallocated, this.lvAllocated);
		}
		#endregion
		#endregion
	}
}
