/*
 * Runs the main setup window: a menu bar and a split view in which the left tree picks which
 * settings editor fills the right panel. The constructor translates the menu captions (except
 * under Mono), builds the menu and wires the Load and tree-selection events; Load then has
 * SetupMainCtrl fill the tree. Each menu item passes an action name to runActionEvent, which hands
 * the work to SetupMainCtrl or SetupMain and turns any error string they report into an exception
 * shown in a message box. Selecting a tree node clears the right panel and rebuilds it from the
 * node's slash-separated string tag.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Common.UI.Controls;
using System.IO;
using Agora.Setup.GlobalisedProperty1;

namespace Agora.Setup {
	public class frmSetupMainEvo1 : System.Windows.Forms.Form {
		
		/// <summary>
		/// Container created by InitializeComponent that owns the designer components; Dispose
		/// releases it.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Designer-created item with empty text at index 0 of setupMenuMain; buildMenu adds its
		/// menus after it, so it stays the first entry of the menu bar.
		/// </summary>
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MainMenu setupMenuMain;
		/// <summary>
		/// Taken from oSetupCtrl.oSetup in the constructor; it supplies the culture translator and
		/// the business objects that the panel editors are built on.
		/// </summary>
		private SetupMain oSetup;
		private SetupMainCtrl oSetupCtrl;
		/// <summary>
		/// When true, the constructor and tvSelection_AfterSelect skip the culture translation
		/// calls, and the flag is passed on to each editor control that is created.
		/// </summary>
		private Boolean IsRunningWithMONO;

		public frmSetupMainEvo1(SetupMainCtrl oSetupCtrl, bool IsRunningWithMONO) {
            // Must run first, because every later step reads splitContainer1, tvSelection or
            // setupMenuMain, and these are only created here.
            InitializeComponent();

			this.oSetupCtrl = oSetupCtrl;
			this.oSetup = oSetupCtrl.oSetup;
			this.IsRunningWithMONO = IsRunningWithMONO;

            // Under Mono translateKeys is skipped, so the mnu caption fields keep their initial
            // empty strings and buildMenu gives those menu items empty captions.
            if (IsRunningWithMONO) {
                this.Text = "Setup";
            }
            else
            {
                translateKeys();
            }

			// buildMenu reads the caption fields that translateKeys has just filled, so the two
			// calls must stay in this order.
			buildMenu();

            // c refers to Panel2's own live control collection, not a copy, so the translation
            // pass covers whatever Panel2 holds at the time it runs.
            Control.ControlCollection c = this.splitContainer1.Panel2.Controls;
            if (!IsRunningWithMONO) {
                this.oSetup.oCulture.TransWindowsControls(ref c);
            }

            // The handlers are attached with new delegates here and detached with equivalent new
            // delegates in Dispose; removal works because delegates to the same target and method
            // compare equal.
            this.Load += new EventHandler(frmSetupMainEvo1_Load);
            this.tvSelection.AfterSelect += new TreeViewEventHandler(tvSelection_AfterSelect);

			// Uses the form-level err field; if a product-list error is reported, err is replaced
			// with the translated critical-error message and is not displayed here.
			oSetupCtrl.refreshProductList(ref err);
			if(err != "") {err = this.oSetup.oCulture.TransMes("@ERR_CRITCL_MSG","","","","");}
		}

		protected override void Dispose( bool disposing )	{
			// Default dispose method was run from Visual Designer
			// Added code for manual cleanups
			if (disposing)
			{
                // Detaches both handlers the constructor attached before the components are
                // disposed, so no handler runs against a form being torn down.
                this.Load -= new EventHandler(frmSetupMainEvo1_Load);
                this.tvSelection.AfterSelect -= new TreeViewEventHandler(tvSelection_AfterSelect);

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        /// <summary>
        /// Fills the tree when the form loads rather than in the constructor. AfterSelect is
        /// already wired by then, so any node that buildSelectionTree selects reaches
        /// tvSelection_AfterSelect.
        /// </summary>
        private void frmSetupMainEvo1_Load(object sender, EventArgs e) {
            String err = "";
            oSetupCtrl.buildSelectionTree(this.tvSelection, ref err);
            if (err != "") {
                // Tree-building errors are reported but the form stays open, possibly with an
                // incomplete tree.
                MessageBox.Show(err, this.oSetup.oCulture.TransMesPlus("@ERR_CRITCL_MSG"));
            }
        }


		private void translateKeys()
		{
			// now have local translations for menu items to display during the step operations.
            csDtoTranslateList keys = new csDtoTranslateList();
			keys.Add("@FILE");
			keys.Add("@UNINSTALL_SV&");
			keys.Add("@EXIT&");
			keys.Add("@ADD");
			keys.Add("@EDIT");
			keys.Add("@DELETE");
			keys.Add("@SERIALISATION");
			keys.Add("@SAVE");
			keys.Add("@LOAD");

			keys.Add("@USERS");
            keys.Add("@CLEAR_USER");
            keys.Add("@CLEAR_ALL_USER");

            
            keys.Add("@USER_ALLOC");
			keys.Add("@USER_WIZARD");
            keys.Add("@PROFILES");
            keys.Add("@ASSIGN");

            keys.Add("@CLEAR_ALL");


            // The list is passed by ref and filled in place; each entry's Description holds the
            // translated text used below.
            this.oSetup.oCulture.TransKeysGet(ref keys);
			mnuFile = keys.Item[0].Description;
			this.mnuFileUninstall  = keys.Item[1].Description;
			this.mnuFileClose  = keys.Item[2].Description;

			mnuAdd = keys.Item[3].Description;
			mnuEdit = keys.Item[4].Description;
			mnuDelete = keys.Item[5].Description;

			mnuSerial = keys.Item[6].Description;
			mnuSerialSave = keys.Item[7].Description;
			mnuSerialLoad = keys.Item[8].Description;

			// "@CLEAR_ALL" was added last, after the user and profile keys, so the Serialisation
			// clear caption comes from index 16 even though it sits with the serialisation fields.
			mnuSerialClear = keys.Item[16].Description;


			mnuUser = keys.Item[9].Description;
			mnuUserClear  = keys.Item[10].Description;
			mnuUserClearAll = keys.Item[11].Description;

			mnuUserAlloc = keys.Item[12].Description;
			mnuUserWiz = keys.Item[13].Description;

			// Indexes 14 and 15 map to "@PROFILES" and "@ASSIGN".
			this.mnuProfile  = keys.Item[14].Description;
			this.mnuProfileAssign  = keys.Item[15].Description;

		}
		/// <summary>
		/// Shared with the constructor's refreshProductList call; runActionEvent and
		/// tvSelection_AfterSelect declare their own local err and do not use this field.
		/// </summary>
		private String err = "";
		/// <summary>
		/// Menu captions filled by translateKeys and read by buildMenu; they remain empty when
		/// translateKeys is skipped.
		/// </summary>
		private String mnuFile = "";
		private String mnuFileClose = "";
		private String mnuFileUninstall = "";
		private String mnuSerial = "";
		private String mnuSerialLoad = "";
		private String mnuSerialSave = "";
		private String mnuSerialClear = "";

		/// <summary>
		/// mnuAdd, mnuEdit and mnuDelete are each used in more than one menu, so the User and
		/// Profiles menus, and the Serialisation edit item, share those captions.
		/// </summary>
		private String mnuAdd = "";
		private String mnuEdit = "";
		private String mnuDelete = "";
		private String mnuUser = "";
		private String mnuUserClear = "";
		private String mnuUserClearAll = "";
		private String mnuUserAlloc = "";
		private String mnuUserWiz = "";


		private String mnuProfile = "";
		private String mnuProfileAssign = "";
		

		/// <summary>
		/// Appends four top-level menus (File, Serialisation, Users, Profiles) after the designer's
		/// item. Every clickable item is bound to a small handler that only passes an action name
		/// to runActionEvent, so new behaviour belongs in runActionEvent's switch.
		/// </summary>
		private void buildMenu() {
        
			// File Menu
			MenuItem oMenu = new MenuItem(mnuFile);
			setupMenuMain.MenuItems.Add(oMenu);

			MenuItem oSubMenu = new MenuItem(mnuFileUninstall);
			oSubMenu.Click += new System.EventHandler(this.menuFileUninstallFenteno);
			oMenu.MenuItems.Add(oSubMenu);
			// A MenuItem whose text is "-" is drawn by Windows Forms as a separator line.
			oMenu.MenuItems.Add(new MenuItem("-"));

			// The close caption, already translated by translateKeys, is passed through
			// TransMesPlus once more before use.
			oSubMenu = new MenuItem(this.oSetup.oCulture.TransMesPlus(mnuFileClose));
			// Alt+F4 is shown next to the item and runs menuFileQuit, which closes and disposes
			// the form through runActionEvent.
			oSubMenu.Shortcut = Shortcut.AltF4;
			oSubMenu.ShowShortcut = true;
			oSubMenu.Click += new System.EventHandler(this.menuFileQuit);
			oMenu.MenuItems.Add(oSubMenu);

            //Serialisation Menu
            oMenu = new MenuItem(mnuSerial);
            setupMenuMain.MenuItems.Add(oMenu);

            // The Serialisation edit item uses the shared mnuEdit caption and F7; it only selects
            // the SETUP/SERIAL tree node.
            oSubMenu = new MenuItem(mnuEdit);
            oSubMenu.Click += new System.EventHandler(this.menuSerialEdit);
            oSubMenu.Shortcut = Shortcut.F7;
            oSubMenu.ShowShortcut = true;
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuSerialSave);
            oSubMenu.Click += new System.EventHandler(this.menuSerialSave);
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuSerialLoad);
            oSubMenu.Click += new System.EventHandler(this.menuSerialLoad);
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem("-");
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuSerialClear);
            oSubMenu.Click += new System.EventHandler(this.menuSerialClearAll);
            oMenu.MenuItems.Add(oSubMenu);

			// User Menu
			oMenu = new MenuItem(mnuUser);
			setupMenuMain.MenuItems.Add(oMenu);

            // The shortcut keys across the menus are F2 user edit, F3 profile edit, F4 profile
            // assign, F7 serialisation edit, F8 allocation and F11 user clear; a new item needs a
            // key not already in this set.
            oSubMenu = new MenuItem(mnuAdd);
            oSubMenu.Click += new System.EventHandler(this.menuUserAdd);
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuEdit);
			oSubMenu.Click += new System.EventHandler(this.menuUserEdit);
			oSubMenu.Shortcut = Shortcut.F2;
			oSubMenu.ShowShortcut = true;
			oMenu.MenuItems.Add(oSubMenu);

			oSubMenu = new MenuItem(mnuDelete);
			oSubMenu.Click += new System.EventHandler(this.menuUserDelete);
			oMenu.MenuItems.Add(oSubMenu);

			oSubMenu = new MenuItem("-");
			oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuUserClear);
			oSubMenu.Click += new System.EventHandler(this.menuUserClear);
			oSubMenu.Shortcut = Shortcut.F11;
			oSubMenu.ShowShortcut = true;
			oMenu.MenuItems.Add(oSubMenu);
			
			oSubMenu = new MenuItem(mnuUserClearAll);
			oSubMenu.Click += new System.EventHandler(this.menuUserClearAll);
			oMenu.MenuItems.Add(oSubMenu);

			oSubMenu = new MenuItem("-");
			oMenu.MenuItems.Add(oSubMenu);

			// Allocation opens no dialog; runActionEvent selects the SETUP/ALLOCATION node so the
			// tree-selection handler fills the panel.
			oSubMenu = new MenuItem(mnuUserAlloc);
			oSubMenu.Click += new System.EventHandler(this.menuUserAllocate);
			oSubMenu.Shortcut = Shortcut.F8;
			oSubMenu.ShowShortcut = true;
			oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuUserWiz);
            oSubMenu.Click += new System.EventHandler(this.menuUserWizard);
            oMenu.MenuItems.Add(oSubMenu);

            // Profiles Menu
            oMenu = new MenuItem(mnuProfile);
            setupMenuMain.MenuItems.Add(oMenu);

            oSubMenu = new MenuItem(mnuAdd);
            oSubMenu.Click += new System.EventHandler(this.menuProfileAdd);
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuEdit);
            oSubMenu.Click += new System.EventHandler(this.menuProfileEdit);
            oSubMenu.Shortcut = Shortcut.F3;
            oSubMenu.ShowShortcut = true;
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuDelete);
            oSubMenu.Click += new System.EventHandler(this.menuProfileDelete);
            oMenu.MenuItems.Add(oSubMenu);

            oSubMenu = new MenuItem(mnuProfileAssign);
            oSubMenu.Click += new System.EventHandler(this.menuProfileAssign);
            oSubMenu.Shortcut = Shortcut.F4;
            oSubMenu.ShowShortcut = true;
            oMenu.MenuItems.Add(oSubMenu);
        }

        private MainMenu getMainMenu() {
            return (this.setupMenuMain);
        }
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.setupMenuMain = new System.Windows.Forms.MainMenu(this.components);
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.tvSelection = new System.Windows.Forms.TreeView();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // setupMenuMain
            // 
            this.setupMenuMain.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem1});
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 0;
            this.menuItem1.Text = "";
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.tvSelection);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.splitContainer1.Size = new System.Drawing.Size(792, 576);
            this.splitContainer1.SplitterDistance = 140;
            this.splitContainer1.TabIndex = 4;
            // 
            // tvSelection
            // 
            this.tvSelection.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvSelection.HideSelection = false;
            this.tvSelection.Location = new System.Drawing.Point(0, 0);
            this.tvSelection.Name = "tvSelection";
            this.tvSelection.Size = new System.Drawing.Size(140, 576);
            this.tvSelection.TabIndex = 1;
            // 
            // frmSetupMainEvo1
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
            this.ClientSize = new System.Drawing.Size(792, 576);
            this.Controls.Add(this.splitContainer1);
            this.Menu = this.setupMenuMain;
            this.Name = "frmSetupMainEvo1";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Tag = "@SETUP";
            this.Text = "frmMain1";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

        private SplitContainer splitContainer1;
        private TreeView tvSelection;

		/// <summary>
		/// Every handler below only forwards a fixed action name; the name must match a case label
		/// in runActionEvent exactly, or the default case silently does nothing.
		/// </summary>
		private void menuFileQuit(object sender, System.EventArgs e) {
			this.runActionEvent("QUIT");
		}

		private void menuFileUninstallFenteno(object sender, System.EventArgs e) {
			this.runActionEvent("FENTENO_UNINSTALL");
		}

		private void menuSerialEdit(object sender, System.EventArgs e) {
			this.runActionEvent("SERIAL_EDIT");
		}

		private void menuSerialSave(object sender, System.EventArgs e) {
			this.runActionEvent("SERIAL_SAVE");
		}

		private void menuSerialLoad(object sender, System.EventArgs e) {
			this.runActionEvent("SERIAL_LOAD");
		}

		private void menuUserAdd(object sender, System.EventArgs e) {
			this.runActionEvent("USER_ADD");
		}

		private void menuUserEdit(object sender, System.EventArgs e) {
			this.runActionEvent("USER_EDIT");
		}

		private void menuUserDelete(object sender, System.EventArgs e) {
			this.runActionEvent("USER_DELETE");
		}

		private void menuUserClear(object sender, System.EventArgs e) {
			this.runActionEvent("USER_CLEAR");
		}
		private void menuUserClearAll(object sender, System.EventArgs e) {
			this.runActionEvent("USER_CLEARALL");
		}

		private void menuUserAllocate(object sender, System.EventArgs e) {
			this.runActionEvent("USER_ALLOC");
		}

		private void menuUserWizard(object sender, System.EventArgs e) {
			this.runActionEvent("USER_WIZARD");
		}

        private void menuProfileAdd(object sender, System.EventArgs e) {
            this.runActionEvent("PROFILE_ADD");
        }

        private void menuProfileEdit(object sender, System.EventArgs e) {
            this.runActionEvent("PROFILE_EDIT");
        }

        private void menuProfileDelete(object sender, System.EventArgs e) {
            this.runActionEvent("PROFILE_DELETE");
        }

        private void menuProfileAssign(object sender, System.EventArgs e) {
            this.runActionEvent("PROFILE_ASSIGN");
        }

        private void menuSerialClearAll(object sender, System.EventArgs e) {
            this.runActionEvent("SERIAL_CLEAR_ALL");
        }

        /// <summary>
        /// Central dispatcher for menu actions. Each case calls SetupMainCtrl or SetupMain, passing
        /// a local err by ref, and throws when err comes back non-empty; the single catch shows err
        /// joined to the exception message. For a reported error "Disk full" the box reads "Disk
        /// full::Disk full"; for an exception thrown by a callee with err still empty it reads "::"
        /// plus the message.
        /// </summary>
        private void runActionEvent(String eventName) {
            String err = "";
            try {
                switch (eventName) {
                    case "QUIT":
                        // Close is followed by Dispose, so the form and its components are
                        // released here rather than left to whoever opened it.
                        this.Close();
                        this.Dispose();
                        break;

                    case "FENTENO_UNINSTALL":
                        frmFentenoUninstall form = this.oSetup.getFentenoUninstallForm(ref err);
                        // The dialog is shown before err is checked, so a failure reported by
                        // getFentenoUninstallForm only surfaces after the dialog closes.
                        form.ShowDialog();
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "SERIAL_EDIT":
                        // Editing serialisation is done in the panel: selecting the node lets
                        // tvSelection_AfterSelect build the serialisation editor.
                        this.oSetupCtrl.selectTreeNode(this.tvSelection, "SETUP/SERIAL");
                        break;

                    case "SERIAL_SAVE":
                        // The serialisation node is selected before saving, so the right panel
                        // shows the serialisation view while the write runs.
                        this.oSetupCtrl.selectTreeNode(this.tvSelection, "SETUP/SERIAL");
                        Serialisation serialObject = this.oSetup.getSerialisationObject(ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        // The write is reached only after getSerialisationObject reports no error;
                        // a write error is thrown as well and ends in the same message box.
                        serialObject.writeSerialisationToDisk(ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "SERIAL_LOAD":
                        this.oSetupCtrl.selectTreeNode(this.tvSelection, "SETUP/SERIAL");
                        serialObject = this.oSetup.getSerialisationObject(ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        // The false argument is passed unchanged to readSerialisationFromDisk; its
                        // meaning lies in that method.
                        serialObject.readSerialisationFromDisk(false, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "SERIAL_CLEAR_ALL":
                        serialObject = this.oSetup.getSerialisationObject(ref err);
                        DialogResult result;
                        // The user must confirm; the title and prompt come from culture keys, and
                        // "@SERIAL_DETAILS" is passed as an argument to the "@CLEAR_ALL%?"
                        // message.
                        result = MessageBox.Show(this.oSetup.oCulture.TransMes("@CLEAR_ALL%?", "@SERIAL_DETAILS", "", "", ""), this.oSetup.oCulture.TransMesPlus("@CLEAR_ALL"), MessageBoxButtons.YesNo);
                        if (result == DialogResult.Yes) {
                            // Only after Yes is everything cleared and reLogin called on
                            // SetupMain; No leaves the data untouched.
                            serialObject.serialisationClearAll(true);
                            this.oSetup.reLogin();
                        }
                        break;

                    case "USER_ADD":
                        this.oSetupCtrl.addUser(this.tvSelection, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "USER_EDIT":
                        // Edit, delete and clear operations also receive Panel2, so SetupMainCtrl
                        // can work with the editor currently shown there; add and clear-all
                        // receive only the tree.
                        this.oSetupCtrl.editUser(this.tvSelection, this.splitContainer1.Panel2, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "USER_DELETE":
                        this.oSetupCtrl.deleteUser(this.tvSelection, this.splitContainer1.Panel2, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "USER_CLEAR":
                        this.oSetupCtrl.clearUser(this.tvSelection, this.splitContainer1.Panel2, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "USER_CLEARALL":
                        this.oSetupCtrl.clearAllUser(this.tvSelection, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "USER_ALLOC":
                        // Only moves the tree selection; the allocation editor itself is built by
                        // tvSelection_AfterSelect.
                        this.oSetupCtrl.selectTreeNode(this.tvSelection, "SETUP/ALLOCATION");
                        break;

                    case "USER_WIZARD":
                        // The wizard form is obtained first and shown only when no error was
                        // reported.
                        frmUserImportWizard oForm = this.oSetup.getUserImportForm(ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        else {
                            Form f = oForm;
                            // The form is translated before ShowDialog so its captions are already
                            // localised when it appears; it is wrapped as a Form local because the
                            // call takes a Form by ref.
                            oSetup.oCulture.TransWindowsForm(ref f, oSetup.oCulture.Language);
                            oForm.ShowDialog();
                            // On a completed wizard the user, profile and remote-user data are
                            // marked changed and the tree selection moves to SETUP/USERS; on
                            // cancel nothing is marked.
                            if (!oForm.IsCanceled) {
                                this.oSetup.setUserChanged();
                                this.oSetup.setUserProfileChanged();
                                this.oSetup.setRemoteUserChanged();
                                this.oSetupCtrl.selectTreeNode(this.tvSelection, "SETUP/XXX");
                                this.oSetupCtrl.selectTreeNode(this.tvSelection, "SETUP/USERS");
                            }
                            // A form shown with ShowDialog is not disposed when it closes, so it
                            // is released explicitly here.
                            oForm.Dispose();
                        }
                        break;


                    case "PROFILE_ADD":
                        this.oSetupCtrl.addProfile(this.tvSelection, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "PROFILE_EDIT":
                        this.oSetupCtrl.editProfile(this.tvSelection, this.splitContainer1.Panel2, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "PROFILE_DELETE":
                        this.oSetupCtrl.deleteProfile(this.tvSelection, this.splitContainer1.Panel2, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    case "PROFILE_ASSIGN":
                        this.oSetupCtrl.assignProfile(this.tvSelection, this.splitContainer1.Panel2, ref err);
                        if (err != "") {
                            throw new Exception(err);
                        }
                        break;

                    default:
                        break;
                }
            }
            catch (Exception ex) {
                MessageBox.Show(err + "::" + ex.Message, "Setup Error");
            }

        }

        /// <summary>
        /// Rebuilds the right panel for the newly selected node. It first removes and disposes
        /// every control in Panel2, then reads the node's tag; only string tags beginning with
        /// "SETUP/" add an editor, and any other tag leaves the panel empty. The second tag segment
        /// picks the editor and later segments give module, instance and type. Any exception,
        /// including a failed number conversion, ends in the "Tree Selection Error" box.
        /// </summary>
        private void tvSelection_AfterSelect(object sender, TreeViewEventArgs e) {
            try {

                Control.ControlCollection c = this.splitContainer1.Panel2.Controls;
                String err = "";
                int x;
                // Runs from the last index down, because each Remove shifts the later controls
                // left; a forward loop would skip every other control.
                for (x = this.splitContainer1.Panel2.Controls.Count - 1; x >= 0; x--) {
                    Control removedControl = null;
                    try {
                        removedControl = this.splitContainer1.Panel2.Controls[x];
                        this.splitContainer1.Panel2.Controls.Remove(removedControl);
                        removedControl.Dispose();
                    }
                    catch (Exception ex) {
                        // A failed removal still disposes the control and keeps only the last
                        // error message; that message is not shown.
                        removedControl.Dispose();
                        err = ex.Message;
                    }
                }

                if (e.Node.Tag == null) {
                    return;
                }
                // Tags of any type other than string are ignored, so callers that store objects in
                // Tag get an empty panel.
                if (e.Node.Tag.GetType().FullName != "System.String")
                    return;

                String nodeTag = (String)e.Node.Tag;

                if (nodeTag.StartsWith("SETUP/")) {
                    char[] delimiterChars = { '/' };

                    // "SETUP/" always splits into at least two parts, so tag[1] exists; for
                    // "SETUP/" alone it is an empty string and matches no case. The switch is
                    // case-sensitive, so "DataLink" and "General" must keep their mixed case while
                    // the other segments are upper case.
                    String[] tag = nodeTag.Split(delimiterChars);
                    // Instance defaults to 1 and is only changed by the SERIAL four-part and
                    // ALLOCATION five-part paths.
                    short instance = 1;
                    switch (tag[1]) {
                        case "USERS":
                            UserConfiguration userConfig = this.oSetup.getUserConfigurationObject(ref err);
                            if (err != "") { throw new Exception(err); }
                            ctlUserConfiguration userConfigControl = new ctlUserConfiguration(userConfig, this.IsRunningWithMONO);
                            this.splitContainer1.Panel2.Controls.Add(userConfigControl);
                            break;

                        case "REMOTE":
                            UserRemote userRemote = this.oSetup.getRemoteUserObject(ref err);
                            if (err != "") { throw new Exception(err); }
                            ctlUserRemote remoteUserControl = new ctlUserRemote(userRemote, this.IsRunningWithMONO);
                            this.splitContainer1.Panel2.Controls.Add(remoteUserControl);
                            break;

                        case "PROFILES":
                            UserProfile userProfile = this.oSetup.getUserProfileObject(ref err);
                            if (err != "") { throw new Exception(err); }
                            ctlUserProfile userProfileControl = new ctlUserProfile(userProfile, this.IsRunningWithMONO);
                            this.splitContainer1.Panel2.Controls.Add(userProfileControl);
                            break;

                        case "SECURITY":
                            SecurityViews securityView = this.oSetup.getSecurityViewObject(ref err);
                            if (err != "") { throw new Exception(err); }
                            // This is the only editor whose constructor reports an error of its
                            // own, so err is checked twice.
                            ctlSecurityView securityViewControl = new ctlSecurityView(securityView, this.IsRunningWithMONO, ref err);
                            if (err != "") { throw new Exception(err); }
                            this.splitContainer1.Panel2.Controls.Add(securityViewControl);
                            break;

                        case "SERIAL":
                            Serialisation serial = this.oSetup.getSerialisationObject(ref err);
                            if (err != "") { throw new Exception(err); }
                            String module;
                            instance = 1;
                            // A two-part "SETUP/SERIAL" tag shows nothing. A three-part tag, e.g.
                            // "SETUP/SERIAL/MOD", shows the editor for module MOD at instance 1,
                            // but only when the node has no children. A four-part tag, e.g.
                            // "SETUP/SERIAL/MOD/2", shows instance 2 whether or not the node has
                            // children. Five or more parts show nothing.
                            if (tag.Length >= 3) {
                                module = tag[2];
                                if (tag.Length == 3) {
                                    if (e.Node.Nodes.Count <= 0) {
                                        ctlSerialisation serialisationControl = new ctlSerialisation(serial, this.oSetup, ref err);
                                        if (err != "") { throw new Exception(err); }
                                        serialisationControl.setModule(module, instance, IsRunningWithMONO, ref err);
                                        if (err != "") { throw new Exception(err); }
                                        this.splitContainer1.Panel2.Controls.Add(serialisationControl);
                                    }
                                }
                                else if (tag.Length == 4) {
                                    // Convert.ToInt16 throws on text that is not a number or is
                                    // outside the short range; the outer catch reports it.
                                    instance = Convert.ToInt16(tag[3]);
                                    ctlSerialisation serialisationControl = new ctlSerialisation(serial, this.oSetup, ref err);
                                    if (err != "") { throw new Exception(err); }
                                    serialisationControl.setModule(module, instance, IsRunningWithMONO, ref err);
                                    if (err != "") { throw new Exception(err); }
                                    this.splitContainer1.Panel2.Controls.Add(serialisationControl);
                                }
                            }
                            break;

                        case "ALLOCATION":
                            UserAllocation allocation = this.oSetup.getUserAllocationObject(ref err);
                            if (err != "") { throw new Exception(err); }

                            // A four-part tag, e.g. "SETUP/ALLOCATION/MOD/2", applies only to a
                            // node with no children and gives type 2 with instance still 1.
                            // Casting an int to the enum does not check that the value is a
                            // defined member.
                            if (tag.Length == 4) {
                                if (e.Node.Nodes.Count <= 0) {
                                    module = tag[2];
                                    csEngineConstants.LS_APPLICATION type = 0;
                                    if (tag.Length == 4) {
                                        type = (csEngineConstants.LS_APPLICATION)Convert.ToInt32(tag[3]);
                                    }
                                    ctlUserAllocation allocationControl = new ctlUserAllocation(allocation, ref err);
                                    if (err != "") { throw new Exception(err); }
                                    allocationControl.setInitialSelection(module, instance, type);

                                    this.splitContainer1.Panel2.Controls.Add(allocationControl);
                                }
                            }

                            // A five-part tag carries instance before type:
                            // "SETUP/ALLOCATION/MOD/3/2" gives instance 3 and type 2. This path
                            // does not check for child nodes.
                            if (tag.Length == 5) {
                                module = tag[2];
                                csEngineConstants.LS_APPLICATION type = csEngineConstants.LS_APPLICATION.IS_NONE;

                                type = (csEngineConstants.LS_APPLICATION)Convert.ToInt32(tag[4]);
                                // The value is converted to int and then cast to short, so a
                                // number outside the short range wraps instead of throwing.
                                instance = (short)Convert.ToInt32(tag[3]);

                                ctlUserAllocation allocationControl = new ctlUserAllocation(allocation, ref err);
                                if (err != "") { throw new Exception(err); }
                                allocationControl.setInitialSelection(module, instance, type);

                                this.splitContainer1.Panel2.Controls.Add(allocationControl);
                            }
                            break;

                        case "DataLink":
                            DataLink dataLink = this.oSetup.getUpdateDataLinkObject(ref err);
                            if (err != "") { throw new Exception(err); }

                            // The general data-link editor appears only for the bare
                            // "SETUP/DataLink" tag and only when the system is not in web-service
                            // mode.
                            if (tag.Length == 2) {
                                if (!this.oSetup.oAgora.System.WebServiceMode) {
                                    ctlDataLinkGeneral dataLinkControl = new ctlDataLinkGeneral(dataLink, this.IsRunningWithMONO);
                                    this.splitContainer1.Panel2.Controls.Add(dataLinkControl);
                                }
                            }
                            break;

                        case "General":
                            // The logging object is fetched for every General tag, even when the
                            // sub-item does not use it.
                            Logging logObject = this.oSetup.getLoggingObject(ref err);
                            if (err != "") { throw new Exception(err); }

                            if (tag.Length == 3) {
                                switch (tag[2]) {
                                    case "ClientSetup":
                                        if (!this.oSetup.oAgora.System.WebServiceMode) {
                                            // ClientSetup adds nothing to the panel; outside
                                            // web-service mode it builds a fresh engine object and
                                            // opens the client setup window from it.
                                            Agora.Engine.csAgora agora = new Agora.Engine.csAgora();
                                            agora.Engine.System.ClientSetupWindow();
                                        }
                                        break;

                                    case "LoggingDetails":
                                        ctlLoggingDetails logDetails = new ctlLoggingDetails(logObject, this.IsRunningWithMONO);
                                        this.splitContainer1.Panel2.Controls.Add(logDetails);
                                        break;

                                    default:
                                        break;
                                }
                            }
                            break;

                        default:
                            break;
                    }

                    // c is the same live Panel2 collection, so translation covers the editor just
                    // added; non-SETUP tags return before this step and never reach it.
                    if (!this.IsRunningWithMONO) {
                        this.oSetup.oCulture.TransWindowsControls(ref c, this.oSetup.oCulture.Language);
                    }
                }
            }
            catch (Exception ex) {
                // An error after the clearing loop leaves the panel empty or holding only the
                // controls added before the failure.
                MessageBox.Show(ex.Message, "Tree Selection Error");
            }
        }

    }

}
