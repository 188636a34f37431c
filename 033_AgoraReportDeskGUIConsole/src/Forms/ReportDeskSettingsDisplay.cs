 using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Agora.ReportDesk.Common;
using Agora.Needle;

namespace Agora.ReportDesk.GUI.Console.Forms
{
	/// <summary>
	/// Form which allows the user to configure settings contained in settings hanlders
	/// </summary>
	public sealed class ReportDeskSettingsDisplay : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button cmdApply;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.Button cmdOK;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.TreeNode _root = null;
		private ImageList _images = new ImageList();
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.TreeView tvItems;
		private System.Windows.Forms.Panel panelSettings;
		private ReportDeskConsole _console;

		/// <summary>
		/// InitializeComponent must run first because populateTree fills tvItems and the
		/// translation pass walks the controls it creates. The title is set last, from the
		/// translated settings message.
		/// </summary>
		public ReportDeskSettingsDisplay(ReportDeskConsole console)
		{
			// Required for Windows Form Designer support
			InitializeComponent();

			_console = console;
			// add images and nodes
			populateTree();

			// hook up event handlers
			this.tvItems.AfterSelect += new TreeViewEventHandler(tvItems_AfterSelect);

			// 'this' cannot be passed by ref, so a local copy of the reference is passed to the
			// translator.
			Form tempWindow = this;
			_console.oAgora.Culture.TransWindowsForm(ref tempWindow);

			// set the title
			this.Text = ReportDeskCommon.ReportDeskTitle + " " + _console.oAgora.Culture.TransMes("@SETTINGS");
		}

		/// <summary>
		/// The root node has no tag and every other node's tag is its settings handler. If a
		/// handler's panel cannot be built, a panel holding a label with the error message takes
		/// its place, so the right side is never left stale.
		/// </summary>
		private void tvItems_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			Panel pnl;
			// if tag is null we are pointing at the root
			if(e.Node.Tag == null)
			{
				// do nothing!
				return;
			}// end if

			try
			{
				// A tag that is not a settings handler gives null here, and the exception that
				// follows is shown as the label panel.
				pnl = (e.Node.Tag as ReportDeskSettingsHandler).GetSettingsPanel();

				// The Controls property cannot be passed by ref, so it goes through a local.
				Control.ControlCollection tempControls = pnl.Controls;

				_console.oAgora.Culture.TransWindowsControls(ref tempControls);

			}// end try
			catch(Exception ex)
			{
				// one of the settings handlers failed for some reason
				// return a panel with a label showing the error
				Label l = new Label();
				l.Text = ex.Message;
				l.TextAlign = ContentAlignment.MiddleCenter;
				l.Dock = DockStyle.Fill;
				pnl = new Panel();
				pnl.Controls.Add(l);
			}// end catch

			// set up the panel
			panelSettings.Controls.Clear();
			panelSettings.Controls.Add(pnl);
			panelSettings.Controls[0].Dock = DockStyle.Fill;
		}

		/// <summary>
		/// Populate treeview with nodes
		/// </summary>
		private void populateTree()
		{
			// Image index 0 is the application icon used by the root, and each handler then
			// appends one icon. For example, with three handlers the root uses 0 and the handlers
			// use 1, 2 and 3.
			try
			{
				// configure the imagelist
				_images.ImageSize = new System.Drawing.Size(16,16);
				// add the application icon to the treeview
				IconManager im = _console.ResourceManager.IconManagerGet("Icons.Vision.ico", _console.GetType().Assembly);
				System.Drawing.Icon ico = im.FindIcon(IconManager.IconStyle.Normal);
				_images.Images.Add(ico);

				// create root node for the treeview
				_root = new TreeNode(ReportDeskCommon.ReportDeskTitle + " - " + _console.oAgora.Culture.TransMes("@SETTINGS"));
				_root.ImageIndex = _root.StateImageIndex = _root.SelectedImageIndex = 0;

				// clear nodes in the treeview that may not have been removed previously
				tvItems.Nodes.Clear();
				tvItems.Nodes.Add(_root);

				// add new settings handlers
				for(int i = 0; i < _console.SettingsManager.Count; i++)
				{
					// A failing handler is reported inside addNewSettingsHandler, so the remaining
					// handlers are still added.
					addNewSettingsHandler(_console.SettingsManager[i]);
				}// end for

				// expand root to show other nodes
				_root.Expand();

				// set up treeview
				tvItems.StateImageList = _images;
			}// end try
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}// end catch
		}

		/// <summary>
		/// Add a settings handler to the treeview, and add it to the list of settings we've added settings to
		/// </summary>
		/// <param name="handler">Handler to add the treeview, providing it returns true forSupportsSettings()</param>
		private void addNewSettingsHandler(ReportDeskSettingsHandler handler)
		{
			try
			{	
				// only add the handler if it says it supports our settings
				if(!handler.GetSupportsSettings())
					return;

				// Stored settings are loaded before SettingsChanged is hooked up, so any change
				// raised while loading does not enable Apply.
				handler.LoadStoredSettingsIntoControls();

				// now populate treeview
				TreeNode node = new TreeNode(handler.GetSettingsTitle());
				// Titles starting with "@" are message keys and are translated. Other titles are
				// shown as given.
				if(node.Text.StartsWith ("@"))
				{
					node.Text = _console.oAgora.Culture.TransMes(node.Text);
				}

				// set up icon image for treeview
				_images.Images.Add(_console.ResourceManager.IconManagerGet(handler.GetSettingsResourceName(), handler.GetType().Assembly).FindIcon(IconManager.IconStyle.Normal));
				// The node uses the icon that was just appended, which is always the last image in
				// the list.
				node.ImageIndex = node.StateImageIndex = node.SelectedImageIndex = _images.Images.Count-1;
				// set the node's tag to be the handler
				node.Tag = handler;
				// add node to the tree
				_root.Nodes.Add(node);

				// hook up for changes
				handler.SettingsChanged += new SettingsChangedHandler(handler_SettingsChanged);
			}// end try
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}// end catch
		}

		/// <summary>
		/// Check settings and apply them. Returns true if applying the settings failed, false otherwise.
		/// </summary>
		/// <returns></returns>
		private bool applySettings()
		{
			// Settings are applied in two passes. Every handler is checked before any handler is
			// applied. Returning true means the dialog must stay open.
			try
			{
				// first step is to check all settings are OK, before we pass the changed settings
				// up to the base module
				for(int i = 0; i < _root.Nodes.Count; i++)
				{
					try
					{	
						(_root.Nodes[i].Tag as ReportDeskSettingsHandler).CheckSettingsForApplying();
					}// end try
					catch(Exception ex)
					{
						// An exception with an empty message does not block applying, and checking
						// continues with the next handler.
						if(ex.Message.Length > 0)
						{
							MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
							// return here and do not process the rest of the changes
							return true;
						}// end if
					}// end catch
				}// end for

				// ok...apply settings to all handlers, and come back to us with any changed settings
				for(int i = 0; i < _root.Nodes.Count; i++)
				{
					// If one handler fails to apply, the handlers before it stay applied and the
					// settings file is not saved.
					try
					{
						(_root.Nodes[i].Tag as ReportDeskSettingsHandler).ApplySettingsChanges();
					}// end try
					catch(Exception ex)
					{
						MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						// return here and do not process the rest of the changes
						return true;
					}// end try
				}// end for

				// save settings to file
				_console.SettingsManager.SaveToFile();
				// False means every handler was checked, applied and saved.
				return false;
			}// end try
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return true;
			}// end catch
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				// Delegates compare by target and method, so a new delegate removes the one added
				// earlier. This stops a later SettingsChanged from reaching this disposed form.
				this.tvItems.AfterSelect -= new TreeViewEventHandler(tvItems_AfterSelect);

				if(_root != null)
					for(int i = 0; i < _root.Nodes.Count; i++)
					{
						(_root.Nodes[i].Tag as ReportDeskSettingsHandler).SettingsChanged -= new SettingsChangedHandler(handler_SettingsChanged);
					}// end for

				// Clear detaches the handler panel without disposing it, so base.Dispose below
				// does not dispose it with this form.
				panelSettings.Controls.Clear();
				if(components != null)
				{
					components.Dispose();
				}
			}// end if

			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportDeskSettingsDisplay));
            this.panel1 = new System.Windows.Forms.Panel();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.tvItems = new System.Windows.Forms.TreeView();
            this.panelSettings = new System.Windows.Forms.Panel();
            this.cmdApply = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdOK = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel1.Controls.Add(this.splitContainer1);
            this.panel1.Location = new System.Drawing.Point(8, 8);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(624, 400);
            this.panel1.TabIndex = 0;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.tvItems);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.panelSettings);
            this.splitContainer1.Size = new System.Drawing.Size(620, 396);
            this.splitContainer1.SplitterDistance = 205;
            this.splitContainer1.TabIndex = 0;
            // 
            // tvItems
            // 
            this.tvItems.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvItems.Location = new System.Drawing.Point(0, 0);
            this.tvItems.Name = "tvItems";
            this.tvItems.Size = new System.Drawing.Size(205, 396);
            this.tvItems.TabIndex = 1;
            // 
            // panelSettings
            // 
            this.panelSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelSettings.Location = new System.Drawing.Point(0, 0);
            this.panelSettings.Name = "panelSettings";
            this.panelSettings.Size = new System.Drawing.Size(411, 396);
            this.panelSettings.TabIndex = 0;
            // 
            // cmdApply
            // 
            this.cmdApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdApply.Enabled = false;
            this.cmdApply.Location = new System.Drawing.Point(528, 416);
            this.cmdApply.Name = "cmdApply";
            this.cmdApply.Size = new System.Drawing.Size(104, 24);
            this.cmdApply.TabIndex = 3;
            this.cmdApply.Tag = "@APPLY&";
            this.cmdApply.Text = "Apply";
            this.cmdApply.Click += new System.EventHandler(this.cmdApply_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCancel.Location = new System.Drawing.Point(416, 416);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(104, 24);
            this.cmdCancel.TabIndex = 2;
            this.cmdCancel.Tag = "@CANCEL&";
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdOK.Location = new System.Drawing.Point(304, 416);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(104, 24);
            this.cmdOK.TabIndex = 1;
            this.cmdOK.Tag = "@OK&";
            this.cmdOK.Text = "OK";
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // ReportDeskSettingsDisplay
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(640, 448);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdApply);
            this.Controls.Add(this.panel1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(600, 460);
            this.Name = "ReportDeskSettingsDisplay";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Settings";
            this.panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

		#region Event Handlers for the form itself
		/// <summary>
		/// Closes without applying. Handler changes not yet applied are not saved by this dialog.
		/// </summary>
		private void cmdCancel_Click(object sender, EventArgs e)
		{
			try
			{
				this.Close();
				this.Dispose();
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void cmdOK_Click(object sender, EventArgs e)
		{
			try
			{
				// Apply is enabled only after a handler reported a change. If nothing changed, OK
				// just closes.
				if(cmdApply.Enabled == true)
				{
					if(true == applySettings())
					{
						// dont proceed to close and dispose
						return;
					}
					else
					{
						// The console is told about changes only after they were applied and
						// saved.
						_console.settingsChanged();
					}
				}// end if

				this.Close();
				this.Dispose();
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void cmdApply_Click(object sender, EventArgs e)
		{
			try
			{
				if(true == applySettings())
				{
					// dont proceed to close and dispose
					return;
				}
				
				// Apply stays disabled until a handler raises SettingsChanged again.
				cmdApply.Enabled = false;

				_console.settingsChanged();
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
			
		private void handler_SettingsChanged()
		{
			try
			{
				// Any change in any handler enables Apply, which also makes OK apply before
				// closing.
				cmdApply.Enabled = true;
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		#endregion
	}
}
