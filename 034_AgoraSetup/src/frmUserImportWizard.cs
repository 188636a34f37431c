/*
 * Runs a four-step user import wizard: the list on the left names the steps, and the right panel
 * hosts one step control at a time, each built on the shared UserImport (the remote step also gets
 * UserRemote). Every navigation path (a list click, Next, Back, Finish) first makes the current
 * step control copy its values into UserImport. It then checks that a product is chosen and that
 * the remote password matches its confirmation, and removes and disposes the control.
 * selectedIndex then moves, or stays on the step that failed, and the new step's control is built.
 * Finish runs the import and closes.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using Agora.Engine;
namespace Agora.Setup
{
	public class frmUserImportWizard : Form
	{
		private System.Windows.Forms.ColumnHeader colImportWizardStep;
		private System.Windows.Forms.Panel splitterPanel;
		private System.Windows.Forms.Panel importWizardPanel;
		private System.Windows.Forms.Panel okCancelPanel;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Button cmdBack;
		private System.Windows.Forms.ListView lvUserImportStep;
		private System.Windows.Forms.Button cmdNext;
		private System.Windows.Forms.Button cmdFinish;
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Set to true only in the Cancel handler; closing after Finish leaves it false.
		/// </summary>
		public bool IsCanceled = false;
		private UserImport	oUserImport;
		private UserRemote	oUserRemote;
		private Agora.Gateway.csCulture oCulture;
		/// <summary>
		/// Index of the step whose control is in the panel. Back is disabled on step 0 and Next is
		/// hidden on step 3, so the buttons keep it within 0 to 3. The list item at this index is
		/// reselected after each move.
		/// </summary>
		private int selectedIndex = 0;
		/// <summary>
		/// Lays out the step list docked left, a splitter, and a filling panel that holds the step
		/// host above a 30-pixel button strip. Next and Finish sit at the same spot (x 285), and
		/// only one is visible at a time.
		/// </summary>
		private void InitializeComponent()
		{
			this.colImportWizardStep = new System.Windows.Forms.ColumnHeader();
			this.splitterPanel = new System.Windows.Forms.Panel();
			this.importWizardPanel = new System.Windows.Forms.Panel();
			this.okCancelPanel = new System.Windows.Forms.Panel();
			this.cmdFinish = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.lvUserImportStep = new System.Windows.Forms.ListView();
			this.cmdBack = new System.Windows.Forms.Button();
			this.cmdNext = new System.Windows.Forms.Button();
			this.splitterPanel.SuspendLayout();
			this.okCancelPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// colImportWizardStep
			// 
			this.colImportWizardStep.Text = "Step";
			this.colImportWizardStep.Width = 97;
			// 
			// splitterPanel
			// 
			this.splitterPanel.Controls.Add(this.importWizardPanel);
			this.splitterPanel.Controls.Add(this.okCancelPanel);
			this.splitterPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitterPanel.Location = new System.Drawing.Point(107, 0);
			this.splitterPanel.Name = "splitterPanel";
			this.splitterPanel.Size = new System.Drawing.Size(450, 415);
			this.splitterPanel.TabIndex = 19;
			// 
			// importWizardPanel
			// 
			this.importWizardPanel.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.importWizardPanel.Location = new System.Drawing.Point(0, 0);
			this.importWizardPanel.Name = "importWizardPanel";
			this.importWizardPanel.Size = new System.Drawing.Size(450, 385);
			this.importWizardPanel.TabIndex = 1;
			// 
			// okCancelPanel
			// 
			this.okCancelPanel.Anchor = ((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.okCancelPanel.Controls.Add(this.cmdFinish);
			this.okCancelPanel.Controls.Add(this.cmdBack);
			this.okCancelPanel.Controls.Add(this.cmdCancel);
			this.okCancelPanel.Controls.Add(this.cmdNext);
			this.okCancelPanel.Location = new System.Drawing.Point(0, 385);
			this.okCancelPanel.Name = "okCancelPanel";
			this.okCancelPanel.Size = new System.Drawing.Size(450, 30);
			this.okCancelPanel.TabIndex = 0;
			// 
			// cmdFinish
			// 
			this.cmdFinish.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdFinish.Location = new System.Drawing.Point(285, 6);
			this.cmdFinish.Name = "cmdFinish";
			this.cmdFinish.Size = new System.Drawing.Size(75, 21);
			this.cmdFinish.TabIndex = 14;
			this.cmdFinish.Tag = "@FINISH";
			this.cmdFinish.Text = "Finish";
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(363, 6);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 21);
			this.cmdCancel.TabIndex = 12;
			this.cmdCancel.Tag = "@CANCEL";
			this.cmdCancel.Text = "cmdCancel";
			// 
			// splitter1
			// 
			this.splitter1.Location = new System.Drawing.Point(104, 0);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(3, 415);
			this.splitter1.TabIndex = 18;
			this.splitter1.TabStop = false;
			// 
			// lvUserImportStep
			// 
			this.lvUserImportStep.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																								this.colImportWizardStep});
			this.lvUserImportStep.Dock = System.Windows.Forms.DockStyle.Left;
			this.lvUserImportStep.HideSelection = false;
			this.lvUserImportStep.Location = new System.Drawing.Point(0, 0);
			this.lvUserImportStep.MultiSelect = false;
			this.lvUserImportStep.Name = "lvUserImportStep";
			this.lvUserImportStep.Size = new System.Drawing.Size(104, 415);
			this.lvUserImportStep.TabIndex = 17;
			this.lvUserImportStep.UseCompatibleStateImageBehavior = false;
			this.lvUserImportStep.View = System.Windows.Forms.View.Details;
			// 
			// cmdBack
			// 
			this.cmdBack.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdBack.Image = global::Agora.Setup.Properties.Resources.media_rewind;
			this.cmdBack.Location = new System.Drawing.Point(204, 6);
			this.cmdBack.Name = "cmdBack";
			this.cmdBack.Size = new System.Drawing.Size(75, 21);
			this.cmdBack.TabIndex = 13;
			this.cmdBack.Tag = "";
			// 
			// cmdNext
			// 
			this.cmdNext.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdNext.Image = global::Agora.Setup.Properties.Resources.media_fast_forward;
			this.cmdNext.Location = new System.Drawing.Point(285, 5);
			this.cmdNext.Name = "cmdNext";
			this.cmdNext.Size = new System.Drawing.Size(75, 21);
			this.cmdNext.TabIndex = 11;
			this.cmdNext.Tag = "";
			// 
			// frmUserImportWizard
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
			this.ClientSize = new System.Drawing.Size(557, 415);
			this.Controls.Add(this.splitterPanel);
			this.Controls.Add(this.splitter1);
			this.Controls.Add(this.lvUserImportStep);
			this.Name = "frmUserImportWizard";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "@USER_WIZARD";
			this.Text = "frmUserImportWizard";
			this.splitterPanel.ResumeLayout(false);
			this.okCancelPanel.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		/// <summary>
		/// Errors are reported through err instead of thrown: any exception during setup is caught
		/// and its message stored, so the caller has to check err before showing the form.
		/// </summary>
		public frmUserImportWizard(UserImport oUserImport, UserRemote oUserRemote, ref string err)
		{
			err = "";
			try 
			{
				InitializeComponent();
				this.Icon = oUserImport.icon;
				this.oUserImport = oUserImport;
				this.oUserRemote = oUserRemote;
				this.oCulture = oUserImport.oCulture;

				//init userImport password to avoid initialisation in all userimport controls
				this.oUserImport.defaultPassword = new csDtoUserAdminPassword();
				// Events
				this.Load += new System.EventHandler(this.frmUserImportWizard_Load);
				// Handlers are attached here rather than in InitializeComponent; Dispose detaches
				// the Load and list mouse handlers again.
				this.lvUserImportStep.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lvUserImportStep_MouseDown);
				this.lvUserImportStep.MouseUp +=new MouseEventHandler(lvUserImportStep_MouseUp);
				this.cmdNext.Click += new System.EventHandler(this.cmdNext_Click);
				this.cmdBack.Click += new System.EventHandler(this.cmdBack_Click);
				this.cmdFinish.Click += new System.EventHandler(this.cmdFinish_Click);
				this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			}
			catch(Exception ex)
			{
				err = ex.Message;
			}
		}
		/// <summary>
		/// Detaches the Load and list mouse handlers before releasing the designer components.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				this.Load -= new System.EventHandler(this.frmUserImportWizard_Load);
				this.lvUserImportStep.MouseDown -= new System.Windows.Forms.MouseEventHandler(this.lvUserImportStep_MouseDown);
				this.lvUserImportStep.MouseUp -= new MouseEventHandler(lvUserImportStep_MouseUp);
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		
		private void frmUserImportWizard_Load(object sender, System.EventArgs e)
		{
			// This is the panel's live collection, so the product control that populateWizardSteps
			// adds through setFirstScreen is included when the collection is translated
			// afterwards.
			Control.ControlCollection controls = importWizardPanel.Controls;
			populateWizardSteps(lvUserImportStep);
			this.oCulture.TransWindowsControls(ref controls);
		}
		/// <summary>
		/// Builds the step list in a fixed order that the handlers depend on. They select items 0
		/// and 2 by index after a failed product or password check, and they switch on each item's
		/// Tag to pick the step control.
		/// </summary>
		private void populateWizardSteps(ListView lv)
		{
			lv.Items.Clear();
			ListViewItem item;

			item = new ListViewItem(this.oCulture.TransMesPlus("@PRODUCT"));
			item.Tag = "PRODUCT";
			lv.Items.Add(item);
			
			item = new ListViewItem(this.oCulture.TransMesPlus("@USERS"));
			item.Tag = "USER_OPTIONS";
			lv.Items.Add(item);

			item = new ListViewItem(this.oCulture.TransMesPlus("@USER_REMOTE_S"));
			item.Tag = "REMOTE_USER_OPTIONS";
			lv.Items.Add(item);

			item = new ListViewItem(this.oCulture.TransMesPlus("@BGT_ADDUSERS"));
			item.Tag = "IMPORT_USERS";
			lv.Items.Add(item);

			string err="";
			setFirstScreen(ref err);
		}
		/// <summary>
		/// Shows the product step with Back disabled, as there is no earlier step. An error message
		/// returned by the product control's constructor is rethrown and ends up in err.
		/// </summary>
		private void setFirstScreen(ref string err)
		{
			err="";
			try 
			{
				selectedIndex = 0;
				lvUserImportStep.Items[0].Selected = true;
				UserControl ctlWP = new ctlUserImportWizardProduct(oUserImport, ref err);
				if(err!="") throw new Exception(err);
				importWizardPanel.Controls.Add(ctlWP);
				cmdNext.Enabled = true;
				cmdNext.Visible = true;
				cmdFinish.Visible = false;
				cmdBack.Enabled = false;
			}
			catch(Exception ex) 
			{
				err = ex.Message;
			}
		}
		/// <summary>
		/// Jumps to the clicked step; a click on empty space or on the already selected item does
		/// nothing. Example: on step 0 with no product chosen, clicking step 3 sets selectedIndex
		/// to 3. The product check resets it to 0, and the product control is rebuilt instead of
		/// the import step.
		/// </summary>
		private void lvUserImportStep_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			string err="";
			try
			{
				Control.ControlCollection controls = importWizardPanel.Controls;
				Control ctl = null;
				ListViewItem checkItem=lvUserImportStep.GetItemAt(e.X,e.Y);
				if(checkItem == null)
					return;
				//user click again same item
				if(lvUserImportStep.SelectedItems.Count > 0 && checkItem == lvUserImportStep.SelectedItems[0]) 
					return;

				 // Set before the harvest loop so the validation cases below can override it with
				 // the failing step.
				 selectedIndex=checkItem.Index;

				// get current control
				for(int i=importWizardPanel.Controls.Count - 1; i >= 0; i--) 
				{
					// Walks backwards, so removing a control inside the loop does not shift the
					// indexes still to be visited.
					ctl = importWizardPanel.Controls[i];
					// Step controls are recognised by full type name. Each case copies the
					// control's values into oUserImport through dataGet or getData before the
					// control is removed and disposed.
					switch(ctl.GetType().FullName)
					{
						case "Agora.Setup.ctlUserImportWizardProduct":
						{
							((ctlUserImportWizardProduct)ctl).dataGet();
							// An empty product sends the user back to step 0: the clicked item is
							// deselected and item 0 selected.
							if(oUserImport.currentProduct == "")
							{
								MessageBox.Show("Product Not Set");
								importWizardPanel.Controls.Remove(ctl);
								ctl.Dispose();
								checkItem.Selected = false;
								lvUserImportStep.Items[0].Selected = true;
								selectedIndex = 0;
							}
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardUser":
						{
							((ctlUserImportWizardUser)ctl).dataGet();
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardRemote":
						{
							((ctlUserImportWizardRemote)ctl).getData();
							// Differing remote password and confirmation keep the wizard on step
							// 2, the remote options step.
							if(oUserImport.defaultRemotePasswordConfirm != oUserImport.defaultRemotePassword)
							{
								MessageBox.Show("Password Confirmation Error");
								importWizardPanel.Controls.Remove(ctl);
								ctl.Dispose();
								checkItem.Selected = false;
								lvUserImportStep.Items[2].Selected = true;
								selectedIndex = 2;
							}
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardFinishEvo1":
						{
							((ctlUserImportWizardFinishEvo1)ctl).getData();
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}

					}
				}

				// Builds the control for selectedIndex, which after a failed check is the failing
				// step rather than the clicked one. On the import step Next is hidden and Finish
				// shown in its place. Back is disabled on the product step, and also on the import
				// step when it is reached this way.
				switch((string)lvUserImportStep.Items[selectedIndex].Tag)
				{
					case "PRODUCT":
					{
						ctl = new ctlUserImportWizardProduct(oUserImport, ref err);
						if(err !="") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = false;
						break;
					}
					case "USER_OPTIONS":
					{
						ctl = new ctlUserImportWizardUser(oUserImport, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = true;
						break;
					}
					case "REMOTE_USER_OPTIONS":
					{
						ctl = new ctlUserImportWizardRemote(oUserImport, oUserRemote, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = true;
						break;
					}
					case "IMPORT_USERS":
					{
						ctl = new ctlUserImportWizardFinishEvo1(oUserImport, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = false;
						cmdNext.Visible = false;
						cmdFinish.Visible = true;
						cmdBack.Enabled = false;
						break;
					}

				}
				// Translates the newly added step control, passing the culture's current language
				// explicitly.
				this.oCulture.TransWindowsControls(ref controls, this.oCulture.Language);
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, "User Import Wizard Error");
			}
		}

		/// <summary>
		/// Reselects the shown step's item after every press on the list. This covers a click that
		/// MouseDown reverted to a failed step and a click that hit no item, so the highlight
		/// always matches the panel.
		/// </summary>
		private void lvUserImportStep_MouseUp(object sender, MouseEventArgs e)
		{
			lvUserImportStep.Items[selectedIndex].Selected = true;
		}
		/// <summary>
		/// Harvests and validates the current step the same way as a list click, then advances one
		/// step unless a check failed. Example: on step 2 with the password and confirmation
		/// differing, selectedIndex stays 2 and the remote control is rebuilt.
		/// </summary>
		private void cmdNext_Click(object sender, System.EventArgs e)
		{
			string err="";
			// Captured before the loop so a validation case can deselect the item that was current
			// when Next was pressed.
			ListViewItem checkItem=lvUserImportStep.Items[selectedIndex];
			Control ctl = null;
			try
			{
				Control.ControlCollection controls = importWizardPanel.Controls;
				for(int i=importWizardPanel.Controls.Count - 1; i >= 0; i--) 
				{
					ctl = importWizardPanel.Controls[i];
					switch(ctl.GetType().FullName)
					{
						case "Agora.Setup.ctlUserImportWizardProduct":
						{
							((ctlUserImportWizardProduct)ctl).dataGet();
							if(oUserImport.currentProduct == "")
							{
								MessageBox.Show("Product Not Set");
								importWizardPanel.Controls.Remove(ctl);
								ctl.Dispose();
								checkItem.Selected = false;
								lvUserImportStep.Items[0].Selected = true;
								selectedIndex = 0;
							}
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardUser":
						{
							((ctlUserImportWizardUser)ctl).dataGet();
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardRemote":
						{
							((ctlUserImportWizardRemote)ctl).getData();
							if(oUserImport.defaultRemotePasswordConfirm != oUserImport.defaultRemotePassword)
							{
								MessageBox.Show("Password Confirmation Error");
								importWizardPanel.Controls.Remove(ctl);
								ctl.Dispose();
								checkItem.Selected = false;
								lvUserImportStep.Items[2].Selected = true;
								selectedIndex = 2;
							}
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardFinishEvo1":
						{
							((ctlUserImportWizardFinishEvo1)ctl).getData();
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}

					}
				}
				// Incremented after the checks. A failed product or password check leaves the user
				// on the step that failed.
				if(!((selectedIndex == 0 && oUserImport.currentProduct == "") || (selectedIndex == 2 && oUserImport.defaultRemotePasswordConfirm != oUserImport.defaultRemotePassword))) selectedIndex++;
				// Keeps the list highlight in step with the control about to be shown.
				lvUserImportStep.Items[selectedIndex].Selected = true;
				switch((string)lvUserImportStep.Items[selectedIndex].Tag)
				{
					case "PRODUCT":
					{
						ctl = new ctlUserImportWizardProduct(oUserImport, ref err);
						if(err !="") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = false;
						break;
					}
					case "USER_OPTIONS":
					{
						ctl = new ctlUserImportWizardUser(oUserImport, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = true;
						break;
					}
					case "REMOTE_USER_OPTIONS":
					{
						ctl = new ctlUserImportWizardRemote(oUserImport, oUserRemote, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = true;
						break;
					}
					case "IMPORT_USERS":
					{
						ctl = new ctlUserImportWizardFinishEvo1(oUserImport, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						// Unlike reaching the import step by a list click, arriving here through
						// Next leaves Back enabled.
						cmdNext.Enabled = false;
						cmdNext.Visible = false;
						cmdFinish.Visible = true;
						cmdBack.Enabled = true;
						break;
					}
				}
				this.oCulture.TransWindowsControls(ref controls);
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, "User Import Wizard Error");
			}
		}

		/// <summary>
		/// Mirrors Next but moves one step back. Only the password check holds the index: the
		/// product check can fail only on step 0, and Back is disabled there.
		/// </summary>
		private void cmdBack_Click(object sender, System.EventArgs e)
		{
			Control ctl = null;
			ListViewItem checkItem=lvUserImportStep.Items[selectedIndex];
			string err="";
			try
			{
				for(int i=importWizardPanel.Controls.Count - 1; i >= 0; i--) 
				{
					ctl = importWizardPanel.Controls[i];
					switch(ctl.GetType().FullName)
					{
						case "Agora.Setup.ctlUserImportWizardProduct":
						{
							((ctlUserImportWizardProduct)ctl).dataGet();
							if(oUserImport.currentProduct == "")
							{
								MessageBox.Show("Product Not Set");
								importWizardPanel.Controls.Remove(ctl);
								ctl.Dispose();
								checkItem.Selected = false;
								lvUserImportStep.Items[0].Selected = true;
								selectedIndex = 0;
							}
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardUser":
						{
							((ctlUserImportWizardUser)ctl).dataGet();
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardRemote":
						{
							((ctlUserImportWizardRemote)ctl).getData();
							if(oUserImport.defaultRemotePasswordConfirm != oUserImport.defaultRemotePassword)
							{
								MessageBox.Show("Password Confirmation Error");
								importWizardPanel.Controls.Remove(ctl);
								ctl.Dispose();
								checkItem.Selected = false;
								lvUserImportStep.Items[2].Selected = true;
								selectedIndex = 2;
							}
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
						case "Agora.Setup.ctlUserImportWizardFinishEvo1":
						{
							((ctlUserImportWizardFinishEvo1)ctl).getData();
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						}
					}
				}
				// A failed password check leaves the user on the remote step.
				if(!(selectedIndex == 2 && oUserImport.defaultRemotePasswordConfirm != oUserImport.defaultRemotePassword)) selectedIndex--;
				// After a failed password check this reselects item 2, and the remote control is
				// rebuilt with the values just harvested.
				lvUserImportStep.Items[selectedIndex].Selected = true;
				switch((string)lvUserImportStep.Items[selectedIndex].Tag)
				{
					case "PRODUCT":
					{
						ctl = new ctlUserImportWizardProduct(oUserImport, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = false;
						break;
					}
					case "USER_OPTIONS":
					{
						ctl = new ctlUserImportWizardUser(oUserImport, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = true;
						break;
					}
					case "REMOTE_USER_OPTIONS":
					{
						ctl = new ctlUserImportWizardRemote(oUserImport, oUserRemote,  ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = true;
						cmdNext.Visible = true;
						cmdFinish.Visible = false;
						cmdBack.Enabled = true;
						break;
					}
					case "IMPORT_USERS":
					{
						ctl = new ctlUserImportWizardFinishEvo1(oUserImport, ref err);
						if(err != "") throw new Exception(err);
						importWizardPanel.Controls.Add(ctl);
						cmdNext.Enabled = false;
						cmdNext.Visible = false;
						cmdFinish.Visible = true;
						cmdBack.Enabled = true;
						break;
					}
				}
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, "User Import Wizard Error");
			}
		}

		/// <summary>
		/// Finish is shown only on the import step. It copies that step's values into oUserImport,
		/// runs the import, and closes the form with IsCanceled still false.
		/// </summary>
		private void cmdFinish_Click(object sender, System.EventArgs e)
		{
			string err="";
			Control ctl = null;
			ListViewItem checkItem=lvUserImportStep.Items[selectedIndex];
			for(int i=importWizardPanel.Controls.Count - 1; i >= 0; i--) 
			{
				ctl = importWizardPanel.Controls[i];
				switch(ctl.GetType().FullName)
				{
					case "Agora.Setup.ctlUserImportWizardProduct":
					{
						((ctlUserImportWizardProduct)ctl).dataGet();
						if(oUserImport.currentProduct == "")
						{
							MessageBox.Show("Product Not Set");
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							checkItem.Selected = false;
							lvUserImportStep.Items[0].Selected = true;
							selectedIndex = 0;
						}
						importWizardPanel.Controls.Remove(ctl);
						ctl.Dispose();
						break;
					}
					case "Agora.Setup.ctlUserImportWizardUser":
					{
						((ctlUserImportWizardUser)ctl).dataGet();
						importWizardPanel.Controls.Remove(ctl);
						ctl.Dispose();
						break;
					}
					case "Agora.Setup.ctlUserImportWizardRemote":
					{
						((ctlUserImportWizardRemote)ctl).getData();
						if(oUserImport.defaultRemotePasswordConfirm != oUserImport.defaultRemotePassword)
						{
							MessageBox.Show("Password Confirmation Error");
							importWizardPanel.Controls.Remove(ctl);
							ctl.Dispose();
							checkItem.Selected = false;
							lvUserImportStep.Items[2].Selected = true;
							selectedIndex = 2;
						}
						importWizardPanel.Controls.Remove(ctl);
						ctl.Dispose();
						break;
					}
					case "Agora.Setup.ctlUserImportWizardFinishEvo1":
					{
						((ctlUserImportWizardFinishEvo1)ctl).getData();
						importWizardPanel.Controls.Remove(ctl);
						ctl.Dispose();
						break;
					}

				}
			}
			oUserImport.doImportUsers(ref err);
			Close();
		}

		/// <summary>
		/// When the form is shown with ShowDialog, the button's designer-set DialogResult of Cancel
		/// also becomes the form's result.
		/// </summary>
		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			IsCanceled = true;
			Close();
		}
	}
}
