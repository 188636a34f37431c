/*
 * Hosts the setup screen in a window and turns its menu into named actions. The constructor first
 * fills the menu label fields from culture keys, then builds the main menu from those labels. Both
 * steps are skipped under Mono, which leaves the labels empty. On Load, the shared ctlSetupMain
 * control is placed into the fill-docked panel. Every menu click passes an action name to
 * runActionEvent, which moves the tree selection, calls an oMain or oSetup operation, or opens a
 * dialog. Those operations report failure through a ref error string, which is raised as an
 * exception and shown in a message box.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.DirectoryServices;

using Agora.Engine;
using Agora.Common.UI.Controls;

namespace Agora.Setup
{	
	public class frmSetupMain1 : System.Windows.Forms.Form
	{   
		// --- CONSTANTS
		private string mnuFile            = "";
		/// <summary>
		/// These label fields start empty and are filled only by translateKeys. buildMenu reads
		/// them, so under Mono every menu item except Quit gets empty text.
		/// </summary>
		private string mnuFileClose       = "";
		private string mnuFileUninstall   = "";
		private string mnuSerial          = "";
		private string mnuSerialLoad      = "";
		private string mnuSerialSave      = "";
		private string mnuSerialClear     = "";
		private string mnuAdd             = "";
		private string mnuEdit            = "";
		private string mnuDelete          = "";
		private string mnuUser            = "";
		private string mnuUserClear       = "";
		private string mnuUserClearAll    = "";
		private string mnuUserAlloc       = "";
		private string mnuUserWiz         = "";
		private string mnuProfile         = "";
		private string mnuProfileAssign   = "";
		
		// --- VARIABLES	
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Docked to fill the client area; it holds oMain once the Load handler has added it.
		/// </summary>
		private System.Windows.Forms.Panel panel1;
		/// <summary>
		/// InitializeComponent adds this item first, as an untitled top-level entry, so the File,
		/// Serial, User and Profile menus from buildMenu come after it.
		/// </summary>
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MainMenu setupMenuMain;

		// --- GLOBALS
		private SetupMain oSetup;
		/// <summary>
		/// The shared content panel. Most menu actions run against it, and it supplies the culture
		/// object used for control and message translation.
		/// </summary>
		private ctlSetupMain      oMain;
		private bool IsRunningWithMONO;

		/// <summary>
		/// The order matters: the designer objects must exist before the labels are read, and the
		/// labels must be filled before buildMenu uses them.
		/// </summary>
		public frmSetupMain1(SetupMain oSetup, ctlSetupMain oMain, bool IsRunningWithMONO)
		{
			InitializeComponent();
			
			this.oMain  = oMain;
			this.oSetup = oSetup;
			this.IsRunningWithMONO = IsRunningWithMONO;
			
			// Under Mono the labels are not looked up, so the menu is built from the empty initial
			// values.
			if (! IsRunningWithMONO) {
				translateKeys();
			}
			
			buildMenu();
			
			Control.ControlCollection oControls;
			
			// TransWindowsControls takes the collection by ref, and a property cannot be passed by
			// ref, so it is copied into a local first.
			oControls = panel1.Controls;
			
			if (! IsRunningWithMONO) {
				
				oMain.oCulture.TransWindowsControls(ref oControls);
			}

            // Adding oMain to the panel is deferred until the form loads rather than done here.
            Load += new System.EventHandler(frmSetupMain1_Load);      
		}

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unsubscribing with a new delegate works because delegates with the same target
                // and method compare equal.
                Load -= new System.EventHandler(frmSetupMain1_Load);

                if (components != null)
                {
                    components.Dispose();
                }
            }
 
            base.Dispose(disposing);
        }
		
		private void frmSetupMain1_Load(object sender, System.EventArgs e)
		{
			panel1.Controls.Add(oMain);
		}
		
		private void translateKeys()
		{
			Agora.Engine.csDtoTranslateList oData = new Agora.Engine.csDtoTranslateList();
			
			// Menu constants
			oData.Add("@FILE");            // 00
			oData.Add("@UNINSTALL_SV&");    // 01
			oData.Add("@EXIT&");           // 02
			oData.Add("@ADD");             // 03
			oData.Add("@EDIT");            // 04
			oData.Add("@DELETE");          // 05
			oData.Add("@SERIALISATION"); // 06
			oData.Add("@SAVE");            // 07
			oData.Add("@LOAD");            // 08
			oData.Add("@USERS");           // 09
			oData.Add("@CLEAR_USER");      // 10	
			oData.Add("@CLEAR_ALL_USER");  // 11
			oData.Add("@USER_ALLOC");      // 12
			oData.Add("@USER_WIZARD");     // 13
			oData.Add("@PROFILES");        // 14
			oData.Add("@ASSIGN");          // 15
			oData.Add("@CLEAR_ALL");       // 16
			
			// Get constants
			oSetup.oCulture.TransKeysGet(ref oData);
			
			mnuFile            = oData.Item[0].Description;
			mnuFileUninstall   = oData.Item[1].Description;
			mnuFileClose       = oData.Item[2].Description;
			mnuAdd             = oData.Item[3].Description;
			mnuEdit            = oData.Item[4].Description;
			mnuDelete          = oData.Item[5].Description;
			mnuSerial          = oData.Item[6].Description;
			mnuSerialSave      = oData.Item[7].Description;
			mnuSerialLoad      = oData.Item[8].Description;
			// "@CLEAR_ALL" was appended last, at index 16, even though it belongs to the serial
			// labels. Inserting a key earlier in the list would shift this index and every index
			// after the insertion point.
			mnuSerialClear     = oData.Item[16].Description;
			mnuUser            = oData.Item[9].Description;
			mnuUserClear       = oData.Item[10].Description;
			mnuUserClearAll    = oData.Item[11].Description;
			mnuUserAlloc       = oData.Item[12].Description;
			mnuUserWiz         = oData.Item[13].Description;
			mnuProfile         = oData.Item[14].Description;
			mnuProfileAssign   = oData.Item[15].Description;
		}
		
		/// <summary>
		/// Builds four top-level menus: File, Serial, User and Profile. Each leaf item's Click
		/// handler forwards a fixed action name to runActionEvent. The shortcuts are Alt+F4, F7,
		/// F2, F11, F8, F3 and F4; giving two items the same key would make them compete.
		/// </summary>
		private void buildMenu()
		{
			MenuItem children;
			
			// FILE [00]
			MenuItem menufile = new MenuItem(mnuFile);
			setupMenuMain.MenuItems.Add(menufile);
			
			// FILE UNINSTALL FENTENO [01]
			children = new MenuItem(mnuFileUninstall);
			children.Click += new System.EventHandler(this.menuFileUninstallFenteno);
			menufile.MenuItems.Add(children);
			
			// -
			menufile.MenuItems.Add(new MenuItem("-"));		
			
			// FILE QUIT [02]
			children = new MenuItem(oMain.oCulture.TransMesPlus(mnuFileClose));
			// Unlike the other labels, the Quit text is passed through TransMesPlus before
			// display.
			children.Shortcut = Shortcut.AltF4;
			children.ShowShortcut = true;
			children.Click += new System.EventHandler(this.menuFileQuit);
			menufile.MenuItems.Add(children);
			
			// SERIAL [06]
			MenuItem menuSerial = new MenuItem(mnuSerial);
			setupMenuMain.MenuItems.Add(menuSerial);
			
			// SERIAL EDIT [04]
			children = new MenuItem(mnuEdit);
			// The Edit label is shared by the Serial, User and Profile menus, but each copy is
			// wired to a different handler.
			children.Click += new System.EventHandler(this.menuSerialEdit);
			children.Shortcut = Shortcut.F7;
			children.ShowShortcut = true;
			menuSerial.MenuItems.Add(children);
			
			// SERIAL SAVE [07]
			children = new MenuItem(mnuSerialSave);
			children.Click += new System.EventHandler(this.menuSerialSave);
			menuSerial.MenuItems.Add(children);
			
			// SERIAL LOAD [08]
			children = new MenuItem(mnuSerialLoad);
			children.Click += new System.EventHandler(this.menuSerialLoad);
			menuSerial.MenuItems.Add(children);

			// -
			children = new MenuItem("-");
			// In Windows Forms, a MenuItem whose text is "-" is drawn as a separator line.
			menuSerial.MenuItems.Add(children);
			
			// CLEAR SERIAL [16]
			children = new MenuItem(mnuSerialClear);
			children.Click += new System.EventHandler(this.menuSerialClearAll);
			menuSerial.MenuItems.Add(children);
			
			// USER [09]
			MenuItem menuUser = new MenuItem(mnuUser);
			setupMenuMain.MenuItems.Add(menuUser);
			
			// ADD [03]
			children = new MenuItem(mnuAdd);
			children.Click += new System.EventHandler(this.menuUserAdd);
			menuUser.MenuItems.Add(children);
			
			// EDIT [04]
			children = new MenuItem(mnuEdit);
			children.Click += new System.EventHandler(this.menuUserEdit);
			children.Shortcut = Shortcut.F2;	
			children.ShowShortcut = true;
			menuUser.MenuItems.Add(children);
			
			// DELETE [05]
			children = new MenuItem(mnuDelete);
			children.Click += new System.EventHandler(this.menuUserDelete);
			menuUser.MenuItems.Add(children);
			
			// -
			children = new MenuItem("-");
			menuUser.MenuItems.Add(children);
			
			// CLEAR USER [10]
			children = new MenuItem(mnuUserClear);
			children.Click += new System.EventHandler(this.menuUserClear);	
			children.Shortcut = Shortcut.F11;	
			children.ShowShortcut = true;		
			menuUser.MenuItems.Add(children);
			
			// CLEAR ALL USER [11]
			children = new MenuItem(mnuUserClearAll);
			children.Click += new System.EventHandler(this.menuUserClearAll);
			menuUser.MenuItems.Add(children);
			
			// -
			children = new MenuItem("-");
			menuUser.MenuItems.Add(children);
			
			// ALLOCATE [12]
			children = new MenuItem(mnuUserAlloc);
			children.Click += new System.EventHandler(this.menuUserAllocate);	
			children.Shortcut = Shortcut.F8;	
			children.ShowShortcut = true;		
			menuUser.MenuItems.Add(children);
			
			// IMPORT WIZARD [13]
			children = new MenuItem(mnuUserWiz);
			children.Click += new System.EventHandler(this.menuUserWizard);
			menuUser.MenuItems.Add(children);
			
			// PROFILE [14]
			MenuItem menuProfile = new MenuItem(mnuProfile);
			setupMenuMain.MenuItems.Add(menuProfile);
			
			// ADD [03]
			children = new MenuItem(mnuAdd);
			children.Click += new System.EventHandler(this.menuProfileAdd);
			menuProfile.MenuItems.Add(children);
			
			// EDIT [04]
			children = new MenuItem(mnuEdit);
			children.Click += new System.EventHandler(this.menuProfileEdit);
			children.Shortcut = Shortcut.F3;	
			children.ShowShortcut = true;
			menuProfile.MenuItems.Add(children);
			
			// DELETE [05]
			children = new MenuItem(mnuDelete);
			children.Click += new System.EventHandler(this.menuProfileDelete);
			menuProfile.MenuItems.Add(children);
			
			// ASSIGN [15]
			children = new MenuItem(mnuProfileAssign);
			children.Click += new System.EventHandler(this.menuProfileAssign);	
			children.Shortcut = Shortcut.F4;	
			children.ShowShortcut = true;
			menuProfile.MenuItems.Add(children);
		}
		
		/// <summary>
		/// Returns the menu that InitializeComponent created and buildMenu filled.
		/// </summary>
		private MainMenu getMainMenu()
		{
			return this.setupMenuMain;
		}
		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.panel1 = new System.Windows.Forms.Panel();
			this.setupMenuMain = new System.Windows.Forms.MainMenu(this.components);
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(768, 472);
			this.panel1.TabIndex = 0;
			// 
			// setupMenuMain
			// 
			this.setupMenuMain.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
									this.menuItem1});
			this.menuItem1.Index = 0;
			this.menuItem1.Text = "";
			// 
			// frmSetupMain1
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(768, 472);
			this.Controls.Add(this.panel1);
			this.Menu = this.setupMenuMain;
			this.Name = "frmSetupMain1";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Tag = "@SETUP";
			this.Text = "frmMain1";
			this.ResumeLayout(false);
		}
		#endregion
		
		/// <summary>
		/// Each handler passes one literal name, which must match a case in runActionEvent exactly.
		/// An unmatched name falls through the switch and does nothing.
		/// </summary>
		private void menuFileQuit(object sender, System.EventArgs e)
		{
			runActionEvent("QUIT");				
		}						
		
		private void menuFileUninstallFenteno(object sender, System.EventArgs e)
		{
			runActionEvent("FENTENO_UNINSTALL");				
		}						
		
		private void menuSerialEdit(object sender, System.EventArgs e)
		{
			runActionEvent("SERIAL_EDIT");				
		}						
		
		private void menuSerialSave(object sender, System.EventArgs e)
		{
			runActionEvent("SERIAL_SAVE");				
		}						
		
		private void menuSerialLoad(object sender, System.EventArgs e)
		{
			runActionEvent("SERIAL_LOAD");				
		}						
		
		private void menuUserAdd(object sender, System.EventArgs e)
		{
			runActionEvent("USER_ADD");				
		}						
		
		private void menuUserEdit(object sender, System.EventArgs e)
		{
			runActionEvent("USER_EDIT");				
		}						
		
		private void menuUserDelete(object sender, System.EventArgs e)
		{
			runActionEvent("USER_DELETE");				
		}						
		
		private void menuUserClear(object sender, System.EventArgs e)
		{
			runActionEvent("USER_CLEAR");				
		}						
		
		private void menuUserClearAll(object sender, System.EventArgs e)
		{
			runActionEvent("USER_CLEARALL");				
		}						
		
		private void menuUserAllocate(object sender, System.EventArgs e)
		{
			runActionEvent("USER_ALLOC");				
		}						
		
		private void menuUserWizard(object sender, System.EventArgs e)
		{
			runActionEvent("USER_WIZARD");				
		}						
		
		private void menuProfileAdd(object sender, System.EventArgs e)
		{
			runActionEvent("PROFILE_ADD");				
		}						
		
		private void menuProfileEdit(object sender, System.EventArgs e)
		{
			runActionEvent("PROFILE_EDIT");				
		}						
		
		private void menuProfileDelete(object sender, System.EventArgs e)
		{
			runActionEvent("PROFILE_DELETE");				
		}						
		
		private void menuProfileAssign(object sender, System.EventArgs e)
		{
			runActionEvent("PROFILE_ASSIGN");				
		}						

		private void menuSerialClearAll(object sender, System.EventArgs e)
		{
			runActionEvent("SERIAL_CLEAR_ALL");				
		}						

		/// <summary>
		/// Dispatches one menu action. Helpers signal failure by setting sErrMsg instead of
		/// throwing, and each branch converts a non-empty message into an exception. The single
		/// catch then shows sErrMsg. Any other exception is also caught there, but its own message
		/// is not displayed, only whatever sErrMsg holds at that point.
		/// </summary>
		private void runActionEvent(string eventName)
		{
			// A fresh empty message for each call, so an error from one action cannot carry over
			// into the next.
			string sErrMsg = "";

			try
			{
				switch (eventName)
				{
					case "QUIT":
						// Closes the window and then disposes it explicitly.
						Close();
						this.Dispose();
						break;

					case "FENTENO_UNINSTALL":
						frmFentenoUninstall oFenteno = oSetup.getFentenoUninstallForm(ref sErrMsg);
						
						// The dialog is shown before sErrMsg from getFentenoUninstallForm is
						// checked, so any error appears only after the dialog closes.
						oFenteno.ShowDialog();
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break; 
						
					case "SERIAL_EDIT":
						// Only moves the tree selection to the serial page; nothing is read or
						// written here.
						oMain.selectTreeNode("SETUP/SERIAL");
						break;
						
					case "SERIAL_SAVE":
						oMain.selectTreeNode("SETUP/SERIAL");
						// Saving takes two steps that can each fail: fetching the serialisation
						// object, then writing it. Each step is checked before the next one runs.
						Serialisation oData = oSetup.getSerialisationObject(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						
						oData.writeSerialisationToDisk(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						
						break;
						
					case "SERIAL_LOAD":
						oMain.selectTreeNode("SETUP/SERIAL");
						Serialisation oData1 = oSetup.getSerialisationObject(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						
						// Loading mirrors saving but calls readSerialisationFromDisk with a false
						// first argument.
						oData1.readSerialisationFromDisk(false, ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "SERIAL_CLEAR_ALL":
						Serialisation oData2 = oSetup.getSerialisationObject(ref sErrMsg);
						
						// Clearing happens only if the user answers Yes to the translated
						// confirmation. After clearing, oSetup.reLogin is called. Answering No
						// leaves everything unchanged.
						if (MessageBox.Show(oMain.oCulture.TransMes("@CLEAR_ALL%?", "@SERIAL_DETAILS", "", "", ""), oMain.oCulture.TransMesPlus("@CLEAR_ALL"), System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes) {
							oData2.serialisationClearAll(true);
							oSetup.reLogin();
						}						
						break;
						
					case "USER_ADD":
						// The user and profile actions are delegated to oMain, and each is
						// followed by the same error-string check.
						oMain.addUser(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "USER_EDIT":
						oMain.editUser(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "USER_DELETE":
						oMain.deleteUser(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "USER_CLEAR":
						oMain.clearUser(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "USER_CLEARALL":
						oMain.clearAllUser(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "USER_ALLOC":
						// Allocation only switches the tree to the allocation page.
						oMain.selectTreeNode("SETUP/ALLOCATION");
						break;
						
					case "USER_WIZARD":
						oMain.selectTreeNode("SETUP/USERS");
						// The import wizard is requested after the users page is selected, and a
						// failure to create it stops the action before any dialog opens.
						frmUserImportWizard oWizard = oSetup.getUserImportForm(ref sErrMsg); 
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						
						oWizard.ShowDialog();
                        
                        // sErrMsg is checked again after the wizard closes, although ShowDialog
                        // itself does not take the message.
                        if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "PROFILE_ADD":
						oMain.addProfile(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "PROFILE_EDIT":
						oMain.editProfile(ref sErrMsg);

						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "PROFILE_DELETE":
						oMain.deleteProfile(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
						
					case "PROFILE_ASSIGN":
						oMain.assignProfile(ref sErrMsg);
						
						if (sErrMsg != "") {
							throw new Exception(sErrMsg);
						} 
						break;
				}
			}
			catch(Exception)
			{				
				// The box shows sErrMsg, which is empty if the exception did not come from an
				// error-string check.
				MessageBox.Show(sErrMsg, "Setup Error");
			}
		}
	}
}
