/*
 * Hosts the setup screen as a split view, with a navigation tree on the left and an editor panel
 * on the right. Construction loads the product list through SetupMain, and the Load event then
 * builds the tree. Each node's Tag holds a slash-separated path beginning with SETUP. Selecting a
 * node clears the panel, splits that path and creates the matching editor from a business object
 * that SetupMain supplies. The public user and profile actions either work on the editor already
 * in the panel or first navigate to the right node. Errors come back through ref string parameters
 * and are translated through oCulture.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Agora.Setup;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
	/// <summary>
	/// State shared by the methods: productList is read by the tree builders, mainPanel holds the
	/// editor created for the current selection, and oMain supplies the culture and every business
	/// object.
	/// </summary>
	public class ctlSetupMain : System.Windows.Forms.UserControl 
	{
		/// <summary>
		/// Created in InitializeComponent; its IsMONO flag is passed to most editors and decides
		/// whether panel controls are translated after a selection.
		/// </summary>
		Agora.Gateway.csLibrary oLibrary;
		private System.Windows.Forms.TreeView tvSelection;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel mainPanel;
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Source of oCulture and of every get...Object call used to build editors and to carry out
		/// user and profile actions.
		/// </summary>
		private Agora.Setup.SetupMain oMain;
		public Agora.Gateway.csCulture oCulture;
		/// <summary>
		/// Filled by refreshProductList during construction; buildUserAllocationTree returns early
		/// when it is null.
		/// </summary>
		private Agora.Engine.csDtoProductItem[] productList;
		/// <summary>
		/// Controls are added in reverse z-order. WinForms docks the last-added control first, so
		/// the tree takes the left edge, the splitter sits beside it and mainPanel fills the rest.
		/// </summary>
		private void InitializeComponent()
		{
			this.oLibrary = new Agora.Gateway.csLibrary();
			this.tvSelection = new System.Windows.Forms.TreeView();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.mainPanel = new System.Windows.Forms.Panel();
			this.SuspendLayout();
			// 
			// tvSelection
			// 
			this.tvSelection.Dock = System.Windows.Forms.DockStyle.Left;
			this.tvSelection.ImageIndex = -1;
			this.tvSelection.Location = new System.Drawing.Point(0, 0);
			this.tvSelection.Name = "tvSelection";
			this.tvSelection.SelectedImageIndex = -1;
			this.tvSelection.Size = new System.Drawing.Size(168, 448);
			this.tvSelection.TabIndex = 1;
			// 
			// splitter1
			// 
			this.splitter1.Location = new System.Drawing.Point(168, 0);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(3, 448);
			this.splitter1.TabIndex = 2;
			this.splitter1.TabStop = false;
			// 
			// mainPanel
			// 
			this.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.mainPanel.Location = new System.Drawing.Point(171, 0);
			this.mainPanel.Name = "mainPanel";
			this.mainPanel.Size = new System.Drawing.Size(357, 448);
			this.mainPanel.TabIndex = 3;
			// 
			// ctlSetupMain
			// 
			this.Controls.Add(this.mainPanel);
			this.Controls.Add(this.splitter1);
			this.Controls.Add(this.tvSelection);
			this.Name = "ctlSetupMain";
			this.Size = new System.Drawing.Size(528, 448);
			this.ResumeLayout(false);
		}
		/// <summary>
		/// Non-console construction; delegates with isConsole set to false.
		/// </summary>
		public ctlSetupMain(Agora.Setup.SetupMain oMain, ref string err) : this(oMain,ref err,false)
		{
		}
		public ctlSetupMain(Agora.Setup.SetupMain oMain,ref string err,bool isConsole)
		{
			// InitializeComponent must run first because it creates tvSelection, which later lines
			// reference.
			this.InitializeComponent();
			this.oMain = oMain;
		    // oCulture must be set before the error branch below, which uses it to translate the
		    // message.
		    this.oCulture = this.oMain.oCulture;
			this.refreshProductList(ref err);
			// When loading products fails, err is replaced by the translated critical message and
			// the constructor returns before the Load and AfterSelect handlers are attached. The
			// tree is then never built, so the caller must check err.
			if(err.Length > 0)
			{
				err = this.oCulture.TransMes("@ERR_CRITCL_MSG","","","","");
				return;
			}

			this.Load += new System.EventHandler(this.ctlSetupMain_Load);
			this.tvSelection.AfterSelect += new TreeViewEventHandler(this.tvSelection_AfterSelect);

			this.Dock = System.Windows.Forms.DockStyle.Fill;
			// Console mode shrinks the tree to one pixel and locks the splitter so it cannot be
			// dragged open; navigation then has to come through selectTreeNode.
			if(isConsole)
			{
				this.tvSelection.Width = 1;
				this.splitter1.Enabled = false;
			}
		}
		protected override void Dispose( bool disposing )
		{
			if(disposing)
			{
				// Detaching with a new delegate instance works because delegates compare equal
				// when their target and method match.
				this.Load -= new System.EventHandler(this.ctlSetupMain_Load);
				this.tvSelection.AfterSelect -= new TreeViewEventHandler(this.tvSelection_AfterSelect);
				if(this.components != null)
				{
					this.components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		/// <summary>
		/// Builds the tree into the TreeView when the control first loads, and shows any error in a
		/// message box with a translated caption.
		/// </summary>
		private void ctlSetupMain_Load(object sender, System.EventArgs e)
		{
			string err="";
			
            this.buildSelectionTree(this.tvSelection, ref err);
        
			if(err.Length > 0)
				MessageBox.Show(err,oCulture.TransMesPlus("@ERR_CRITCL_MSG"));
		}
        /// <summary>
        /// Adds six of the sections directly under the given node, without creating a SETUP root
        /// node and without the DataLink and General sections.
        /// </summary>
        private void buildSelectionTree(TreeNode root, ref string err)
        {
            err = "";

            this.buildUserTree(root, ref err);
            this.buildRemoteUserTree(root, ref err);
            this.buildUserProfileTree(root, ref err);
            this.buildSecurityViewTree(root, ref err);
            this.buildUserSerialisationTree(root, ref err);
            this.buildUserAllocationTree(root, ref err);

            if (err.Length > 0)
                err = this.oCulture.TransMes("@ERR_CRITCL_MSG", "", "", "", "");
        }

        /// <summary>
        /// Creates the root node tagged "SETUP" and adds every section beneath it in display order.
        /// The root tag has no trailing slash, so selecting it only clears the panel.
        /// </summary>
        private void buildSelectionTree(TreeView root, ref string err)
		{
			err = "";
			TreeNode tnSETUP = new TreeNode(this.oCulture.TransMesPlus("@SETUP"));
			tnSETUP.Tag = "SETUP";
			root.Nodes.Add(tnSETUP);
			
			this.buildUserTree(tnSETUP,ref err);
			this.buildRemoteUserTree(tnSETUP,ref err);
			this.buildUserProfileTree(tnSETUP,ref err);
			this.buildSecurityViewTree(tnSETUP,ref err);
			this.buildUserSerialisationTree(tnSETUP,ref err);
			this.buildUserAllocationTree(tnSETUP,ref err);
			this.buildDataLinkTree(tnSETUP,ref err);
			this.buildGeneralTree(tnSETUP,ref err);
		    // Any non-empty message is replaced by the translated critical message.
		    if(err.Length > 0)
				err = this.oCulture.TransMes("@ERR_CRITCL_MSG","","","","");
		}
		/// <summary>
		/// The tag's second segment, USERS, is the key AfterSelect switches on. The user actions
		/// compare against the full tag "SETUP/USERS".
		/// </summary>
		private void buildUserTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnUSERS = new TreeNode(this.oCulture.TransMesPlus("@USERS"));
			tnUSERS.Tag = "SETUP/USERS";
			root.Nodes.Add(tnUSERS);
		}
		/// <summary>
		/// Tagged "SETUP/REMOTE"; AfterSelect opens the remote-user editor for it.
		/// </summary>
		private void buildRemoteUserTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnUSERS = new TreeNode(this.oCulture.TransMesPlus("@USER_REMOTE_S"));
			tnUSERS.Tag = "SETUP/REMOTE";
			root.Nodes.Add(tnUSERS);
		}
		/// <summary>
		/// The full tag "SETUP/PROFILES" is what the profile actions test for and navigate to.
		/// </summary>
		private void buildUserProfileTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnPROFILES = new TreeNode(this.oCulture.TransMesPlus("@PROFILES"));
			tnPROFILES.Tag = "SETUP/PROFILES";
			root.Nodes.Add(tnPROFILES);
		}
		private void buildSecurityViewTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnSECURITY = new TreeNode(this.oCulture.TransMesPlus("@SEC_VIEW"));
			tnSECURITY.Tag = "SETUP/SECURITY";
			root.Nodes.Add(tnSECURITY);
		}
		/// <summary>
		/// A visible product with more than one module becomes a parent node with one child per
		/// module, tagged SETUP/SERIAL/code/moduleId. A single-module product becomes a leaf tagged
		/// SETUP/SERIAL/code. For example, product ABC with module 2 gives "SETUP/SERIAL/ABC/2".
		/// </summary>
		private void buildUserSerialisationTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnSERIAL = new TreeNode(this.oCulture.TransMesPlus("@SERIALISATION"));
			tnSERIAL.Tag = "SETUP/SERIAL";
			root.Nodes.Add(tnSERIAL);
			
			for(int p = 0;p<productList.Length;p++)
			{
				if(productList[p].IsVisible)
				{
					if(productList[p].Modules.Item.Length > 1)
					{
						TreeNode tnPROD = new TreeNode(productList[p].Description);
						// Tag is an object, so the concatenation uses its string form and builds a
						// plain string path.
						tnPROD.Tag = tnSERIAL.Tag + "/" + productList[p].Code;
						tnSERIAL.Nodes.Add(tnPROD);
						for(int m = 0;m<productList[p].Modules.Item.Length;m++)
						{
							TreeNode tnModule = null;
							// Every branch, including the nested GSP cases, adds a node of the
							// same shape, so each module gets exactly one child whatever
							// application it maps to.
							switch(productList[p].Modules.Item[m].MapsToApplication)
							{
								case csEngineConstants.LS_APPLICATION.EXEC:
									tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
									tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
									tnPROD.Nodes.Add(tnModule);
									break;
								case csEngineConstants.LS_APPLICATION.PROCESS_PROXY:
									tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
									tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
									tnPROD.Nodes.Add(tnModule);
									break;
                                case csEngineConstants.LS_APPLICATION.POWERPOINT:
                                    tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
                                    tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
                                    tnPROD.Nodes.Add(tnModule);
                                    break;
                                case csEngineConstants.LS_APPLICATION.TASK_MANAGER:
                                    tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
                                    tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
                                    tnPROD.Nodes.Add(tnModule);
                                    break;
                                case csEngineConstants.LS_APPLICATION.BACKGROUND_TASK:
                                    tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
                                    tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
                                    tnPROD.Nodes.Add(tnModule);
                                    break;
								case csEngineConstants.LS_APPLICATION.GSP:
									switch(productList[p].Modules.Item[m].ModuleId)
									{
										case 4:
											tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
											tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
											tnPROD.Nodes.Add(tnModule);
											break;
										case 8:
											tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
											tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
											tnPROD.Nodes.Add(tnModule);
											break;
										case 10:
											tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
											tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
											tnPROD.Nodes.Add(tnModule);
											break;
										default:
											tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
											tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
											tnPROD.Nodes.Add(tnModule);
											break;
									}
									break;
								default:
									tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
									tnModule.Tag = tnSERIAL.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId);
									tnPROD.Nodes.Add(tnModule);
									break;
							}
						}
					}
					else
					{
						TreeNode tnProduct = new TreeNode(productList[p].Description);
                        tnProduct.Tag = tnSERIAL.Tag + "/" + productList[p].Code;
						tnSERIAL.Nodes.Add(tnProduct);
					}
				}
			}
		}
		/// <summary>
		/// Products with several modules get module children tagged with a trailing "/-1", which
		/// makes five segments. Single-module products get one child per recognised application
		/// index, which makes four segments. AfterSelect tells the two apart by segment count.
		/// </summary>
		private void buildUserAllocationTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnALLOC = new TreeNode(this.oCulture.TransMesPlus("@USER_ALLOC"));
			tnALLOC.Tag = "SETUP/ALLOCATION";
			root.Nodes.Add(tnALLOC);
			// Leaves just the allocation section node when no product list was loaded.
			if(productList == null)
				return;
			for(int p = 0;p<productList.Length;p++)
			{
				if(productList[p].IsVisible)
				{
					TreeNode tnPROD = new TreeNode(productList[p].Description);
					tnPROD.Tag = tnALLOC.Tag + "/" + productList[p].Code;
					tnALLOC.Nodes.Add(tnPROD);
					if(productList[p].Modules.Item.Length > 1)
					{
						for(int m = 0;m<productList[p].Modules.Item.Length;m++)
						{
							// Suppressed modules are skipped. A module is then added only while
							// isVisible stays false, which excludes PROCESS_PROXY modules and
							// TASK_MANAGER modules whose SerialKey is empty.
							if(productList[p].Modules.Item[m].UserAllocSuppress == false)
							{
								bool isVisible = false;
								switch(productList[p].Modules.Item[m].MapsToApplication)
								{
									case csEngineConstants.LS_APPLICATION.PROCESS_PROXY:
										isVisible = true;
										break;
									case csEngineConstants.LS_APPLICATION.TASK_MANAGER:
										if(productList[p].Modules.Item[m].SerialKey == "")
											isVisible = true;
										break;
								}
								if(isVisible == false)
								{
									TreeNode tnModule = new TreeNode(productList[p].Modules.Item[m].Description);
									// Example: product ABC, module 3 gives
									// "SETUP/ALLOCATION/ABC/3/-1". AfterSelect reads segment 3 as
									// the module id and segment 4, which is -1, as the application
									// key.
									tnModule.Tag = tnALLOC.Tag + "/" + productList[p].Code + "/" + Convert.ToString(productList[p].Modules.Item[m].ModuleId)+"/-1";
									tnPROD.Nodes.Add(tnModule);
								}		
							}
						}
					}
					else
					{
						// With a single module, the choices come from that module's Application
						// array rather than from the module list.
						Agora.Engine.csDtoProductModuleItem aModule = productList[p].Modules.Item[0];
						// The array index itself is compared with the numeric values of four
						// LS_APPLICATION members. Any other index leaves tnHOME null and adds no
						// node.
						for(int app = 0;app<aModule.Application.Length;app++)
						{
							TreeNode tnHOME = null;
							switch(app)
							{
								case (int)csEngineConstants.LS_APPLICATION.EXCEL_ACTIVEX_CURRENT:
									tnHOME = new TreeNode(this.oCulture.TransMesPlus("@EXCEL"));
									break;
								case (int)csEngineConstants.LS_APPLICATION.WORD_ACTIVEX:
									tnHOME = new TreeNode(this.oCulture.TransMesPlus("@WORD_MS"));
									break;
								case (int)csEngineConstants.LS_APPLICATION.VISION_PROCESS_SERVER:
									tnHOME = new TreeNode(this.oCulture.TransMesPlus("@VISION_EXEC"));
									break;
								case (int)csEngineConstants.LS_APPLICATION.BACKGROUND_TASK:
									tnHOME = new TreeNode(this.oCulture.TransMesPlus("@BGT_CAPTION1"));
									break;
							}
							if(tnHOME != null)
							{
								// Gives SETUP/ALLOCATION/code/appIndex, which is four segments.
								// AfterSelect opens this node with module id 1 and the index as
								// the application key.
								tnHOME.Tag = tnPROD.Tag + "/" + Convert.ToString(app);
								tnPROD.Nodes.Add(tnHOME);
							}
						}
					}
				}
				
			}
		}
		/// <summary>
		/// Labels here are literal text and do not go through oCulture. Each visible product gets
		/// one node under Product Views, whatever its module count.
		/// </summary>
		private void buildDataLinkTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnDATALINK = new TreeNode("DataLink");
			tnDATALINK.Tag = "SETUP/DataLink";
			root.Nodes.Add(tnDATALINK);
			
			TreeNode tnPVIEWS = new TreeNode("Product Views");
			tnPVIEWS.Tag = tnDATALINK.Tag + "/" + "ProductViews";
			tnDATALINK.Nodes.Add(tnPVIEWS);

			for(int p = 0;p<productList.Length;p++)
			{
				if(productList[p].IsVisible)
				{
					if(productList[p].Modules.Item.Length > 1)
					{
						TreeNode tnPROD = new TreeNode(productList[p].Description);
						tnPROD.Tag = tnPVIEWS.Tag + "/" + productList[p].Code;
						tnPVIEWS.Nodes.Add(tnPROD);
					}
					else
					{
						TreeNode tnPROD = new TreeNode(productList[p].Description);
						tnPROD.Tag = tnPVIEWS.Tag + "/" + productList[p].Code;
						tnPVIEWS.Nodes.Add(tnPROD);
					}
				}
			}
		}
		/// <summary>
		/// Fixed structure of labelled nodes with no product data. Only tags split into exactly
		/// three parts open an editor in AfterSelect.
		/// </summary>
		private void buildGeneralTree(TreeNode root,ref string err)
		{
			err = "";
			TreeNode tnGENERAL = new TreeNode("General");
			tnGENERAL.Tag = "SETUP/General";
			root.Nodes.Add(tnGENERAL);
			
			TreeNode tnLOGGING = new TreeNode("Logging Details");
			tnLOGGING.Tag = tnGENERAL.Tag + "/LoggingDetails";
			tnGENERAL.Nodes.Add(tnLOGGING);

			TreeNode tnHELP = new TreeNode("Help");
			tnHELP.Tag = tnGENERAL.Tag + "/Help";
			tnGENERAL.Nodes.Add(tnHELP);

			TreeNode tnSHELP = new TreeNode("Vision Setup Help");
			tnSHELP.Tag = tnHELP.Tag + "/VisionSetupHelp";
			tnHELP.Nodes.Add(tnSHELP);

			TreeNode tnVINFO = new TreeNode("Vision Information");
			tnVINFO.Tag = tnHELP.Tag + "/VisionInformation";
			tnHELP.Nodes.Add(tnVINFO);
		}

		
		/// <summary>
		/// Asks SetupMain for the allocation object and then for its product list. On either
		/// failure it returns with err set and leaves productList unchanged, which is null during
		/// construction.
		/// </summary>
		private void refreshProductList(ref string err)
		{
			err = "";

			UserAllocation oAloc = this.oMain.getUserAllocationObject(ref err);
			if(err.Length > 0)
				return;
			this.productList = oAloc.getProductList(ref err);
			if(err.Length > 0)
				return;
		}
		/// <summary>
		/// Rebuilds the editor panel for the newly selected node. Any failure is shown in a message
		/// box and leaves the panel as it stands at that point.
		/// </summary>
		private void tvSelection_AfterSelect(object sender, TreeViewEventArgs e)
		{
			try
			{
				// ctls refers to the panel's live collection, so the translation at the end sees
				// the editor added below.
				ControlCollection ctls = this.mainPanel.Controls;
				string err="";
				for(int p = 0;p<this.mainPanel.Controls.Count;p++)
				{
					// Each removed control is disposed; exceptions from removal or disposal are
					// ignored.
					try
					{
						Control aControl = this.mainPanel.Controls[p];
						this.mainPanel.Controls.Remove(aControl);
						aControl.Dispose();
					}
					catch(Exception)
					{
					}
				}
				
				// Only string tags are handled; other nodes just leave the panel cleared.
				if(e.Node.Tag == null)
					return;
				if(e.Node.Tag.GetType().FullName != "System.String")
					return;
				string key = (string)e.Node.Tag;
				if(key.StartsWith("SETUP/"))
				{
					char[] aDelimiter = {'/'};
					// Example: "SETUP/SERIAL/ABC/2" splits into SETUP, SERIAL, ABC and 2. Segment
					// 1 picks the case, and the segment count decides how deep the selection is.
					string[] retArray = key.Split(aDelimiter);
					// Default module id used by the three-segment serial leaf and the four-segment
					// allocation node, both of which belong to single-module products.
					short moduleID = 1;
					switch(retArray[1])
					{
						case "USERS":
							UserConfiguration oCon = this.oMain.getUserConfigurationObject(ref err);
							if(err.Length > 0)
								throw new Exception(err);

                            ctlUserConfiguration ctl = new ctlUserConfiguration(oCon, this.oLibrary.IsMONO);

							this.mainPanel.Controls.Add(ctl);
							break;
						case "REMOTE":
							UserRemote oUserRemote = this.oMain.getRemoteUserObject(ref err);
							if(err.Length > 0)
								throw new Exception(err);
							ctlUserRemote ctlRemote = new ctlUserRemote(oUserRemote,this.oLibrary.IsMONO);
							this.mainPanel.Controls.Add(ctlRemote);
							break;
						case "PROFILES":
							UserProfile oUP = this.oMain.getUserProfileObject(ref err);
							if(err.Length > 0)
								throw new Exception(err);
							ctlUserProfile bl;
							bl = new ctlUserProfile(oUP,this.oLibrary.IsMONO);
							this.mainPanel.Controls.Add(bl);
							// Turns off panel scrolling for the profile editor.
							this.mainPanel.AutoScroll = false;
							break;
						case "SECURITY":
							SecurityViews oSV = this.oMain.getSecurityViewObject(ref err);
							if(err.Length > 0)
								throw new Exception(err);
							// This editor reports construction errors through err, which is
							// checked before it is added.
							ctlSecurityView ctlSV = new ctlSecurityView(oSV,this.oLibrary.IsMONO,ref err);
							if(err.Length > 0)
								throw new Exception(err);
							this.mainPanel.Controls.Add(ctlSV);
							break;
						// The serialisation object is fetched even for the section node. Two
						// segments shows nothing. Three segments shows nothing for a product with
						// module children, and otherwise opens module 1. Four segments opens the
						// parsed module.
						case "SERIAL":
							Serialisation oS = this.oMain.getSerialisationObject(ref err);
							if(err.Length > 0)
								throw new Exception(err);

							if(retArray.Length == 2)
								break;
							string key01="";
							if(retArray.Length >= 3)
							{
								key01 = retArray[2];
								if(retArray.Length == 3)
								{
									if(e.Node.Nodes.Count > 0)
										break;
									ctlSerialisation ctlS = new ctlSerialisation(oS,this.oMain,ref err);
									if(err.Length > 0)
										throw new Exception(err);
									ctlS.setModule(key01,moduleID,this.oLibrary.IsMONO,ref err);
									if(err.Length > 0)
										throw new Exception(err);
									this.mainPanel.Controls.Add(ctlS);
								}
								else
								{
									if(retArray.Length == 4)
									{
										// Convert.ToInt16 throws on a non-numeric or out-of-range
										// id; the outer catch reports it.
										moduleID = Convert.ToInt16(retArray[3]);
										ctlSerialisation ctlS01 = new ctlSerialisation(oS,this.oMain,ref err);
										if(err.Length > 0)
											throw new Exception(err);
										ctlS01.setModule(key01,moduleID,this.oLibrary.IsMONO,ref err);
										if(err.Length > 0)
											throw new Exception(err);
										this.mainPanel.Controls.Add(ctlS01);
									}
								}
							}
							
							break;
						// Three-segment product nodes open nothing. Four segments on a childless
						// node is a single-module application and uses module 1. Five segments is
						// a module node that passes its own module id and the trailing application
						// key.
						case "ALLOCATION":
							UserAllocation oAlo = this.oMain.getUserAllocationObject(ref err);
							if(err.Length > 0)
								throw new Exception(err);
							if(retArray.Length == 4 && e.Node.Nodes.Count <= 0)
							{
								key01 = retArray[2];
								csEngineConstants.LS_APPLICATION aAditionalKey = 0;
								if(retArray.Length == 4)
									aAditionalKey = (csEngineConstants.LS_APPLICATION)Convert.ToInt32(retArray[3]);
								ctlUserAllocation ctlAloc = new ctlUserAllocation(oAlo,ref err);
								if(err.Length > 0)
									throw new Exception(err);
								ctlAloc.setInitialSelection(key01,moduleID,aAditionalKey);
								this.mainPanel.Controls.Add(ctlAloc);
							}
							if(retArray.Length == 5)
							{
								key01 = retArray[2];
								csEngineConstants.LS_APPLICATION aAditionalKey = 0;
								// Example: "SETUP/ALLOCATION/ABC/3/-1" gives module id 3 and the
								// application key -1 cast to the enum.
								aAditionalKey = (csEngineConstants.LS_APPLICATION)Convert.ToInt32(retArray[4]);
								moduleID = (short)Convert.ToInt32(retArray[3]);
								ctlUserAllocation ctlAloc = new ctlUserAllocation(oAlo,ref err);
								if(err.Length > 0)
									throw new Exception(err);
								ctlAloc.setInitialSelection(key01,moduleID,aAditionalKey);
								this.mainPanel.Controls.Add(ctlAloc);
							}
							break;
						case "DataLink":
							DataLink oDataLink = this.oMain.getUpdateDataLinkObject(ref err);
							if(err.Length > 0)
								throw new Exception(err);
							// Only the DataLink node itself, with two segments, opens an editor,
							// and not when the system runs in web service mode. Product view nodes
							// open nothing.
							if(retArray.Length == 2)
							{
								if(this.oMain.oAgora.System.WebServiceMode == true)
									break;
								ctlDataLinkGeneral ctlGen = new ctlDataLinkGeneral(oDataLink,this.oLibrary.IsMONO);
								this.mainPanel.Controls.Add(ctlGen);
							}
							break;
						case "General":
                            Agora.Setup.Logging oLog = this.oMain.getLoggingObject(ref err);
                            if (err.Length > 0)
                                throw new Exception(err);
                            // Any three-segment General tag opens the logging editor. That
                            // includes both "SETUP/General/LoggingDetails" and
                            // "SETUP/General/Help".
                            if (retArray.Length == 3)
                            {
                                ctlLoggingDetails ctlLog = new ctlLoggingDetails(oLog, this.oLibrary.IsMONO);
                                this.mainPanel.Controls.Add(ctlLog);
                            }
							break;
					}
				}
				// Translation of the panel's controls is skipped under Mono.
				if(this.oLibrary.IsMONO == false)
					this.oCulture.TransWindowsControls(ref ctls,this.oCulture.Language);
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message ,"Tree Selection Error");
			}
		}

		/// <summary>
		/// Checks top-level nodes, then searches each one's subtree depth-first, so the first match
		/// in tree order wins. Setting SelectedNode raises AfterSelect, which rebuilds the panel.
		/// If nothing matches, the selection is left unchanged.
		/// </summary>
		public void selectTreeNode(string path)
		{
			for(int p =0;p<this.tvSelection.Nodes.Count;p++)
			{
				if(((String)this.tvSelection.Nodes[p].Tag) == path)
				{
					this.tvSelection.SelectedNode = this.tvSelection.Nodes[p];
					return;
				}
				else
				{
					if(this.tvSelection.Nodes[p].Nodes.Count > 0)
					{
						if(this.selectTreeNode(path,this.tvSelection.Nodes[p]) == true)
							return;
					}
				}
			}
		}
		/// <summary>
		/// Recursive depth-first search below root. It returns true once a node whose tag equals
		/// key is selected, which lets callers stop. The cast assumes every tag is a string, as the
		/// builders here create them.
		/// </summary>
		public bool selectTreeNode(string key,System.Windows.Forms.TreeNode root)
		{
			for(int p =0;p<root.Nodes.Count;p++)
			{
				if(((String)root.Nodes[p].Tag) == key)
				{
					this.tvSelection.SelectedNode = root.Nodes[p];
					return(true);
				}
				else
				{
					if(root.Nodes[p].Nodes.Count > 0)
					{
						if(this.selectTreeNode(key,root.Nodes[p]) == true )
							return(true);
					}
				}
			}
			return(false);
		}
		

		#region User Configuration

		/// <summary>
		/// With nothing selected, or with another node selected, this only navigates to the users
		/// node and returns without editing, so the caller must invoke it again. With the users
		/// node selected, it reads the selected user from the editor in the panel.
		/// </summary>
		public void editUser(ref string err)
		{
			err = "";
			try
			{
				if(this.tvSelection.SelectedNode == null)
					this.selectTreeNode("SETUP/USERS");
				else if(((string)this.tvSelection.SelectedNode.Tag == "SETUP/USERS"))
				{
					string code = null;
					for(int p = 0;p<this.mainPanel.Controls.Count;p++)
					{
						// The editor is found by its full type name; when it is absent, or no user
						// is selected, code stays null and nothing happens.
						if(this.mainPanel.Controls[p].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
						{
							ctlUserConfiguration ctl = (ctlUserConfiguration)this.mainPanel.Controls[p];
							code = ctl.getSelectedUserCode();
							break;
						}
					}
					if(code != null)
					{
                        UserConfiguration uc = this.oMain.getUserConfigurationObject(ref err);
						if(err != "")
							throw new Exception(err);

                        frmUserConfigurationEditUserEvo1 frm =  uc.editUserForm(code,ref err);
						Form tmpForm = frm;
						// The form is translated into EN_GB rather than the control's current
						// language.
						uc.oCulture.TransWindowsForm(ref tmpForm,csEngineConstants.LS_LANGUAGE.EN_GB);
						if(err != "")
							throw new Exception(err);
						// Modal; the form is disposed once the dialog closes.
						frm.ShowDialog();
						frm.Dispose();
					}
				}
				else
				{
					this.selectTreeNode("SETUP/USERS");
				}
			}
			catch(Exception ex)
			{
				// Every failure is returned through err instead of being shown here.
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// Uses the same navigate-or-act pattern as editUser, but removes the selected user through
		/// the configuration object without opening a form.
		/// </summary>
		public void deleteUser(ref string err)
		{
			err = "";
			try
			{
				if(this.tvSelection.SelectedNode == null)
					this.selectTreeNode("SETUP/USERS");
				else if(((string)this.tvSelection.SelectedNode.Tag == "SETUP/USERS"))
				{
					string code = null;
					for(int p = 0;p<this.mainPanel.Controls.Count;p++)
					{
						if(this.mainPanel.Controls[p].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
						{
							ctlUserConfiguration ctl = (ctlUserConfiguration)this.mainPanel.Controls[p];
							code = ctl.getSelectedUserCode();
							break;
						}
					}
					if(code != null)
					{
						UserConfiguration uc = this.oMain.getUserConfigurationObject(ref err);
						if(err != "")
							throw new Exception(err);
						uc.removeUser(code,ref err);
						if(err != "")
							throw new Exception(err);
					}
				}
				else
				{
					this.selectTreeNode("SETUP/USERS");
				}
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// Uses the same navigate-or-act pattern and clears the selected user through
		/// UserConfiguration.clearUser.
		/// </summary>
		public void clearUser(ref string err)
		{
			err = "";
			try
			{
				if(this.tvSelection.SelectedNode == null)
					this.selectTreeNode("SETUP/USERS");
				else if(((string)this.tvSelection.SelectedNode.Tag == "SETUP/USERS"))
				{
					string code = null;
					for(int p = 0;p<this.mainPanel.Controls.Count;p++)
					{
						if(this.mainPanel.Controls[p].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
						{
							ctlUserConfiguration ctl = (ctlUserConfiguration)this.mainPanel.Controls[p];
							code = ctl.getSelectedUserCode();
							break;
						}
					}
					if(code != null)
					{
						UserConfiguration uc = this.oMain.getUserConfigurationObject(ref err);
						if(err != "")
							throw new Exception(err);
						uc.clearUser(code,ref err);
						if(err != "")
							throw new Exception(err);
					}
				}
				else
				{
					this.selectTreeNode("SETUP/USERS");
				}
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// Navigates to the users node when needed but then continues. After a translated Yes/No
		/// prompt it clears all users; answering No leaves err empty.
		/// </summary>
		public void clearAllUser(ref string err)
		{
			err = "";
			try
			{
				if(this.tvSelection.SelectedNode == null)
					this.selectTreeNode("SETUP/USERS");
				else if(((string)this.tvSelection.SelectedNode.Tag != "SETUP/USERS"))
					this.selectTreeNode("SETUP/USERS");
				
				UserConfiguration uc = this.oMain.getUserConfigurationObject(ref err);
				if(MessageBox.Show(this.oMain.oCulture.TransMesPlus("@CLEAR_ALL_USR?"),this.oMain.oCulture.TransMesPlus("@CLEAR_ALL"),MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					uc.clearAllUser(ref err);
					if(err != "")
						throw new Exception(err);
				}
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// Selects the users node first so the list editor is shown, then opens the add-user form
		/// modally.
		/// </summary>
		public void addUser(ref string err)
		{
			err = "";
			try
			{
				this.selectTreeNode("SETUP/USERS");
                UserConfiguration uc = this.oMain.getUserConfigurationObject(ref err);
				if(err != "")
					throw new Exception(err);
				frmUserConfigurationEditUserEvo1 frm =  uc.addUserForm(ref err);
				Form tmpForm = frm;
				uc.oCulture.TransWindowsForm(ref tmpForm,csEngineConstants.LS_LANGUAGE.EN_GB);
				if(err != "")
					throw new Exception(err);
				frm.ShowDialog();
				frm.Dispose();
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// The new profile is seeded from the "Guest" profile with its code and description blanked
		/// and the form marked as new. Any error is checked only after this set-up.
		/// </summary>
		public void addProfile(ref string err)
		{
			err = "";
			try
			{
				this.selectTreeNode("SETUP/PROFILES");
				UserProfile up = this.oMain.getUserProfileObject(ref err);
				if(err != "")
					throw new Exception(err);
				frmUserProfileEdit frm =  up.addProfileForm(ref err);
				Form tmpForm = frm;
				up.oCulture.TransWindowsForm(ref tmpForm,csEngineConstants.LS_LANGUAGE.EN_GB);
				csDtoUserProfileItem prof = up.getProfile("Guest",ref err);
				prof.Code = "";
				prof.Description = "";
				frm.setIsNew(true);
				frm.setUserProfile(prof);
				if(err != "")
					throw new Exception(err);
				frm.ShowDialog();
				frm.Dispose();
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// Profile counterpart of editUser. It reads the selected profile code from the profile
		/// editor in the panel, and only the profile list editor supplies it.
		/// </summary>
		public void editProfile(ref string err)
		{
			err = "";
			try
			{
				if(this.tvSelection.SelectedNode == null)
					this.selectTreeNode("SETUP/PROFILES");
				else if (((string)this.tvSelection.SelectedNode.Tag == "SETUP/PROFILES"))
				{
					string code = null;
					for(int p = 0;p<this.mainPanel.Controls.Count;p++)
					{
						if(this.mainPanel.Controls[p].GetType().FullName == "Agora.Setup.ctlUserProfile")
						{
							ctlUserProfile ctl = (ctlUserProfile)this.mainPanel.Controls[p];
							code = ctl.getSelectedProfileCode();
							break;
						}
					}
					if(code != null)
					{
						UserProfile up = this.oMain.getUserProfileObject(ref err);
						if(err != "")
							throw new Exception(err);
						frmUserProfileEdit frm =  up.editProfileForm(code,ref err);
						if(err != "")
							throw new Exception(err);
						Form tmpForm = frm;
						up.oCulture.TransWindowsForm(ref tmpForm,csEngineConstants.LS_LANGUAGE.EN_GB);
						frm.ShowDialog();
						frm.Dispose();
					}
				}
				else
				{
					this.selectTreeNode("SETUP/PROFILES");
				}
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// Deletes the profile selected in the profile editor. Otherwise it only navigates to the
		/// profiles node.
		/// </summary>
		public void deleteProfile(ref string err)
		{
			err = "";
			try
			{
				if(this.tvSelection.SelectedNode == null)
					this.selectTreeNode("SETUP/PROFILES");
				else if (((string)this.tvSelection.SelectedNode.Tag == "SETUP/PROFILES"))
				{
					string code = null;
					for(int p = 0;p<this.mainPanel.Controls.Count;p++)
					{
						if(this.mainPanel.Controls[p].GetType().FullName == "Agora.Setup.ctlUserProfile")
						{
							ctlUserProfile ctl = (ctlUserProfile)this.mainPanel.Controls[p];
							code = ctl.getSelectedProfileCode();
							break;
						}
					}
					if(code != null)
					{
						UserProfile up = this.oMain.getUserProfileObject(ref err);
						if(err != "")
							throw new Exception(err);
						up.deleteUserProfile(code,ref err);
						if(err != "")
							throw new Exception(err);
					}
				}
				else
				{
					this.selectTreeNode("SETUP/PROFILES");
				}
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		/// <summary>
		/// Acts on the user selected in the users editor, not on a profile. With nothing selected
		/// it navigates to profiles, and with another node selected it navigates to users. On OK it
		/// stores the chosen profile code on the user and saves through setUserDetails.
		/// </summary>
		public void assignProfile(ref string err)
		{
			err = "";
			try
			{
				if(this.tvSelection.SelectedNode == null)
					this.selectTreeNode("SETUP/PROFILES");
				else if (((string)this.tvSelection.SelectedNode.Tag == "SETUP/USERS"))
				{
					string code = null;
					for(int p = 0;p<this.mainPanel.Controls.Count;p++)
					{
						if(this.mainPanel.Controls[p].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
						{
							ctlUserConfiguration ctl = (ctlUserConfiguration)this.mainPanel.Controls[p];
							code = ctl.getSelectedUserCode();
							break;
						}
					}
					if(code != null)
					{
                        UserConfiguration uc = this.oMain.getUserConfigurationObject(ref err);
						if(err != "")
							throw new Exception(err);
						csDtoUserAdminItem user = uc.getUserAdmin(code,ref err);
						if(err != "")
							throw new Exception(err);
						frmUserConfigurationProfileSelect frm = new Agora.Setup.frmUserConfigurationProfileSelect(uc);
						Form tmpForm = frm;
						// Unlike the other forms, this one is translated into the control's
						// current language.
						uc.oCulture.TransWindowsForm(ref tmpForm,this.oCulture.Language);
						frm.setSelectedProfile(user.Profile.Code);
						if(frm.ShowDialog() == DialogResult.OK)
						{
							user.Profile.Code = frm.CODE;
							uc.setUserDetails(user,ref err);
							if(err != "")
								throw new Exception(err);
						}
					}
				}
				else
				{
					this.selectTreeNode("SETUP/USERS");
				}
			}
			catch(Exception ex)
			{
				err = ex.Message;
				return;
			}
		}
		#endregion
	}
}
