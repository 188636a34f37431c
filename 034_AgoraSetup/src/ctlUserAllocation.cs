/*
 * Provides a two-list editor that moves users between an unallocated list and an allocated list
 * for one product module, with a UserAllocation object holding the actual state. A caller passes
 * the product code, module ID and application through setInitialSelection; the Load handler then
 * gives them to the allocation object and fills both lists and the count labels. Buttons,
 * double-clicks and drag-and-drop each call setUserAllocation per user and then fireUpdateEvent,
 * while the handler subscribed to allocationListChanged rebuilds both lists from the allocation
 * object. The shared dragSource field tells the drop handlers which list a drag started in.
 */
namespace Agora.Setup
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Agora.Engine;

	/// <summary>
	/// Summary description for ctlUserAllocation.
	/// </summary>
	public class ctlUserAllocation : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Label lblAllocationMaxValue;
		private System.Windows.Forms.Label lblAllocationMax;
		private System.Windows.Forms.Label lblAllocationCountValue;
		private System.Windows.Forms.Label lblAllocationCountLeft;
		private System.Windows.Forms.Label lblUnallocated;
		private System.Windows.Forms.Label lblAllocated;
		private System.ComponentModel.Container components;
		/// <summary>
		/// Source of every list entry and count shown; its allocationListChanged event is
		/// subscribed in the constructor and removed in Dispose.
		/// </summary>
		private UserAllocation oAllocation;
		private System.Windows.Forms.ContextMenu menuAllocated;
		private System.Windows.Forms.ContextMenu menuUnallocated;
        /// <summary>
        /// Application passed to setCurrentApp; set only through setInitialSelection.
        /// </summary>
        private csEngineConstants.LS_APPLICATION appId;
		private System.Windows.Forms.ListView lvUnallocated;
		private System.Windows.Forms.ListView lvAllocated;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private bool unallocatedMouseDown = false;
		private bool allocatedMouseDown = false;
		private System.Windows.Forms.Button btAllocateAll;
		private System.Windows.Forms.Button btAllocateEach;
		private System.Windows.Forms.Button btUnAllocateEach;
		private System.Windows.Forms.Button btUnAllocateAll;
		/// <summary>
		/// Set to the list an item drag starts from and compared by reference in the DragOver and
		/// DragDrop handlers; nothing resets it after a drop, so it keeps the last source.
		/// </summary>
		private object dragSource = null;

		/// <summary>
		/// Empty product code and module 1 remain in effect unless setInitialSelection replaces
		/// them; Load passes whatever is here to setCurrentApp.
		/// </summary>
		private string productCode = "";
		private short moduleID = 1;


		/// <summary>
		/// Hooks the allocation object's change event so the lists are rebuilt on each change, and
		/// adds the Load and Resize handlers that the Dispose override removes again.
		/// </summary>
		public ctlUserAllocation(UserAllocation allocationClass, ref string err)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.oAllocation = allocationClass;
			this.oAllocation.allocationListChanged += new AllocationListEventHandler(oAllocation_allocationListChanged);

			this.Load+=new EventHandler(this.frmUserAllocation_Load);
			this.Resize+=new EventHandler(this.ctlUserAllocation_Resize);


			ToolTip tip = new ToolTip();
			tip.SetToolTip(btAllocateAll, oAllocation.oCulture.TransMesPlus("@ADD% +@ALL"));
			tip.SetToolTip(btAllocateEach, oAllocation.oCulture.TransMesPlus("@ADD"));
			tip.SetToolTip(btUnAllocateAll, oAllocation.oCulture.TransMesPlus("@REMOVE_ALL &-"));
			tip.SetToolTip(btUnAllocateEach, oAllocation.oCulture.TransMesPlus("@REMOVE& &-"));

            // Filling the parent makes the control change size with its host, which triggers the
            // Resize handler below to spread the lists across the new width.
            this.Dock = System.Windows.Forms.DockStyle.Fill;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Handlers are removed by building new delegates for the same method and instance,
			// which compare equal to the ones added.
			if( disposing )
			{
				this.oAllocation.allocationListChanged -= new AllocationListEventHandler(oAllocation_allocationListChanged);
				this.Load-=new EventHandler(this.frmUserAllocation_Load);
					
				lvAllocated.DragOver-= new DragEventHandler(lvAllocated_DragOver);
				lvAllocated.DragDrop-=new DragEventHandler(lvAllocated_DragDrop);
				lvUnallocated.DragOver-=new DragEventHandler(lvUnallocated_DragOver);
				lvUnallocated.DragDrop-=new DragEventHandler(lvUnallocated_DragDrop);
				this.Resize-=new EventHandler(this.ctlUserAllocation_Resize); 

				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Order matters: setCurrentApp must run first so the allocation object reports users for
		/// the selected product module. setCurrentApp throws on its own error, and an error
		/// reported by loadUsersList is rethrown here, so either failure escapes the Load event as
		/// an Exception.
		/// </summary>
		private void frmUserAllocation_Load(object sender, System.EventArgs e)
		{
            string err = "";
            setCurrentApp(ref err);
            loadUsersList(lvUnallocated, lvAllocated, ref err);
            if (err != "")
            {
                throw (new Exception(err));
            }
            
			buildMenus(menuAllocated,menuUnallocated);
			
		}

        /// <summary>
        /// Only stores the values; they reach the allocation object when Load calls setCurrentApp,
        /// so this has to be called before the control loads.
        /// </summary>
        public void setInitialSelection(string productCode, short moduleID, csEngineConstants.LS_APPLICATION appID)
		{
            this.productCode = productCode;
            this.moduleID = moduleID;
            this.appId = appID;


		}

		/// <summary>
		/// Clears and refills both lists and the two count labels from the allocation object; the
		/// allocationListChanged handler calls it after each change.
		/// </summary>
		private void refreshUserList(ListView unAllocated, ListView allocated)
		{
			string err = "";
			unAllocated.Items.Clear();
			allocated.Items.Clear();

			string[] a = oAllocation.getAllocatedUserList(ref err);
			string[] u = oAllocation.getUnallocatedUserList(ref err);
			
			for (int i = 0; i<a.Length; i++) 
			{
				allocated.Items.Add(a[i]);
			}

			for (int i = 0; i<u.Length; i++) 
			{
				unAllocated.Items.Add(u[i]);
			}

			lblAllocationCountValue.Text = Convert.ToString(oAllocation.getUsersLeft());
			lblAllocationMaxValue.Text = Convert.ToString(oAllocation.getMaximumUsers());
			// In concurrent mode the users-left value is hidden; nothing in this control makes it
			// visible again.
			if (oAllocation.getIsConcurrent()){lblAllocationCountValue.Visible = false; }
		}

        /// <summary>
        /// Any message returned through err is thrown as an Exception, so Load does not go on to
        /// fill the lists after a failed selection.
        /// </summary>
        private void setCurrentApp(ref string err)
		{

            oAllocation.setCurrentApp(this.productCode, this.moduleID, this.appId, ref err);
			if (err != "") {throw (new Exception(err));}

		}

		/// <summary>
		/// Does the same work as refreshUserList but reports failures through err instead of
		/// throwing: err is reset at entry, a non-empty err after the two list calls returns before
		/// anything is added, and any exception's message is copied into err.
		/// </summary>
		private void loadUsersList(ListView unAllocated, ListView allocated, ref string err)
		{
			err = "";
			try
			{
				unAllocated.Items.Clear();
				allocated.Items.Clear();

				string[] a = oAllocation.getAllocatedUserList(ref err);
				string[] u = oAllocation.getUnallocatedUserList(ref err);
				if (err != "") {return;}
				// BeginUpdate and EndUpdate hold off repainting while items are added, so each
				// list is redrawn once.
				allocated.BeginUpdate();
				for (int i = 0; i<a.Length; i++) 
				{
					allocated.Items.Add(a[i]);
				}
				allocated.EndUpdate();
			
				unAllocated.BeginUpdate();
				for (int i = 0; i<u.Length; i++) 
				{
					unAllocated.Items.Add(u[i]);
				}	
                unAllocated.EndUpdate();


				lblAllocationCountValue.Text = Convert.ToString(oAllocation.getUsersLeft());
				lblAllocationMaxValue.Text = Convert.ToString(oAllocation.getMaximumUsers());
				if (oAllocation.getIsConcurrent()){lblAllocationCountValue.Visible = false; }
			}
			catch(Exception ex)
			{
				err = ex.Message;
			}
		}


		
		private void buildMenus(ContextMenu menuAllocated, ContextMenu menuUnallocated)
		{
		}
		

		/// <summary>
		/// Unallocates each selected user by its item text, walking the selection from last to
		/// first, then calls fireUpdateEvent once.
		/// </summary>
		private void lvAllocated_DoubleClick_Event(object sender, System.EventArgs e)
		{
			
		
			string err = "";
			for (int i = lvAllocated.SelectedItems.Count - 1; i >= 0; i--)
			{
				if (lvAllocated.SelectedItems[i]!=null) 
				{
                    this.oAllocation.setUserAllocation(lvAllocated.SelectedItems[i].Text, false, ref err);
				}
			}
            oAllocation.fireUpdateEvent();
			
		}
		/// <summary>
		/// Mirrors the allocated double-click but allocates; any exception from the allocation
		/// object is caught and dropped here.
		/// </summary>
		private void lvUnallocated_DoubleClick_Event(object sender, System.EventArgs e)
		{
			
			string err = "";
		    try
		    {
			    for (int i = lvUnallocated.SelectedItems.Count - 1; i >= 0; i--)
			    {
				    if (lvUnallocated.SelectedItems[i]!=null) 
				    {
                        this.oAllocation.setUserAllocation(lvUnallocated.SelectedItems[i].Text, true, ref err);
				    }
			    }
                oAllocation.fireUpdateEvent();
		    }
		    catch(Exception)
		    {
		    }
		}

		/// <summary>
		/// Below the AutoScrollMinSize width (376), widths are computed from that minimum instead
		/// of the real width and list heights are kept, so the layout stops shrinking and the
		/// control scrolls. With the designer values (list left 8, button width 33) that gives (376
		/// - 71 - 10) / 2 = 147. At a width of 414 and a height of 427, the else branch gives list
		/// width (414 - 71 - 10) / 2 = 166, height 427 - (32 + 80) = 315, buttons at 8 + 166 + 10 =
		/// 184 and the allocated list at 184 + 33 + 10 = 227.
		/// </summary>
		private void ctlUserAllocation_Resize(object sender, EventArgs e)
		{
			if (this.Width < this.AutoScrollMinSize.Width)
			{
				lvUnallocated.Width = (this.AutoScrollMinSize.Width - (lvUnallocated.Left + btAllocateAll.Width + 30) - 10)/2;
		
				btAllocateAll.Left = lvUnallocated.Left + lvUnallocated.Width + 10;
				btAllocateEach.Left = btAllocateAll.Left;
				btUnAllocateAll.Left = btAllocateAll.Left;
				btUnAllocateEach.Left = btAllocateAll.Left;
				lvAllocated.Left = btAllocateAll.Left + btAllocateAll.Width + 10;
				lvAllocated.Width = lvUnallocated.Width;
		
				lblAllocated.Left = lvAllocated.Left;

				// The count labels stack under the allocated list with 10-pixel gaps, the maximum
				// row first and the users-left row below it.
				lblAllocationMax.Top = lvAllocated.Top + lvAllocated.Height + 10;
				lblAllocationMaxValue.Top = lvAllocated.Top + lvAllocated.Height + 10;
				lblAllocationCountLeft.Top = lblAllocationMax.Top + lblAllocationMax.Height + 10;
				lblAllocationCountValue.Top = lblAllocationMaxValue.Top + lblAllocationMaxValue.Height + 10;
			}
			else
			{
				lvUnallocated.Width = (this.Width - (lvUnallocated.Left + btAllocateAll.Width + 30) - 10)/2;
				lvUnallocated.Height = this.Height - (lvUnallocated.Top + 80);
		
				btAllocateAll.Left = lvUnallocated.Left + lvUnallocated.Width + 10;
				btAllocateEach.Left = btAllocateAll.Left;
				btUnAllocateAll.Left = btAllocateAll.Left;
				btUnAllocateEach.Left = btAllocateAll.Left;
				lvAllocated.Left = btAllocateAll.Left + btAllocateAll.Width + 10;
				lvAllocated.Width = lvUnallocated.Width;
				lvAllocated.Height = lvUnallocated.Height;
		
				lblAllocated.Left = lvAllocated.Left;

				lblAllocationMax.Top = lvAllocated.Top + lvAllocated.Height + 10;
				lblAllocationMaxValue.Top = lvAllocated.Top + lvAllocated.Height + 10;
				lblAllocationCountLeft.Top = lblAllocationMax.Top + lblAllocationMax.Height + 10;
				lblAllocationCountValue.Top = lblAllocationMaxValue.Top + lblAllocationMaxValue.Height + 10;
			}
		}

		/// <summary>
		/// Allows Move only when the drag began in the unallocated list; a drag over its own source
		/// list gets None. The source's type is checked by full name before it is cast.
		/// </summary>
		private void lvAllocated_DragOver(object sender, DragEventArgs e)                                                           
		{
			if (dragSource != null && dragSource.GetType().FullName == "System.Windows.Forms.ListView") 
			{
				if (((ListView)dragSource) == lvAllocated)
				{
					e.Effect = DragDropEffects.None;
				}

				if (((ListView)dragSource) == lvUnallocated)
				{
					e.Effect = DragDropEffects.Move;
				}
			}
		}

		/// <summary>
		/// A drop back onto the same list clears its flag and returns without changes. A drop from
		/// the unallocated list allocates each of that list's selected users; once past the first
		/// check, fireUpdateEvent is called whatever the source was.
		/// </summary>
		private void lvAllocated_DragDrop(object sender, DragEventArgs e)                                                           
		{
			string err = "";
			if (dragSource == lvAllocated)
			{
				allocatedMouseDown = false;
				return;
			}

			if (dragSource.GetType().FullName == "System.Windows.Forms.ListView")
			{
				unallocatedMouseDown = false;
				if (((ListView)dragSource) == lvUnallocated)
				{
					
					for (int i = lvUnallocated.SelectedItems.Count - 1; i >= 0; i--)
					{
                        this.oAllocation.setUserAllocation(lvUnallocated.SelectedItems[i].Text, true, ref err);
					}
				}
			}
            oAllocation.fireUpdateEvent();
		}
		
		/// <summary>
		/// Mirror of lvAllocated_DragOver: Move only when the drag began in the allocated list.
		/// </summary>
		private void lvUnallocated_DragOver(object sender, DragEventArgs e)                                                           
		{
			if (dragSource != null && dragSource.GetType().FullName == "System.Windows.Forms.ListView") 
			{
				if (((ListView)dragSource) == lvUnallocated)
				{
					e.Effect = DragDropEffects.None;
				}

				if (((ListView)dragSource) == lvAllocated)
				{
					e.Effect = DragDropEffects.Move;
				}
			}
		}
		
		/// <summary>
		/// Mirror of lvAllocated_DragDrop: a drop from the allocated list unallocates each of its
		/// selected users.
		/// </summary>
		private void lvUnallocated_DragDrop(object sender, DragEventArgs e)                                                           
		{
			string err = "";
			if (dragSource == lvUnallocated)
			{
				unallocatedMouseDown = false;
				return;
			}

			if (dragSource.GetType().FullName == "System.Windows.Forms.ListView")
			{
				allocatedMouseDown = false;
				if (((ListView)dragSource) == lvAllocated)
				{
					
					for (int i = lvAllocated.SelectedItems.Count - 1; i >= 0; i--)
					{
                        this.oAllocation.setUserAllocation(lvAllocated.SelectedItems[i].Text, false, ref err);
					}
				}
			}
            oAllocation.fireUpdateEvent();
		}

		/// <summary>
		/// Acts only on the selected unallocated users; the All buttons below walk every item in
		/// the list instead.
		/// </summary>
		private void btAllocateEach_Click(object sender, EventArgs e)                                                           
		{
			string err = "";
			for (int i = lvUnallocated.SelectedItems.Count - 1; i >= 0; i--)
			{
                this.oAllocation.setUserAllocation(lvUnallocated.SelectedItems[i].Text, true, ref err);
			}
            oAllocation.fireUpdateEvent();
		}
		private void btUnAllocateEach_Click(object sender, EventArgs e)                                                           
		{
			string err = "";
			for (int i = lvAllocated.SelectedItems.Count - 1; i >= 0; i--)
			{
                this.oAllocation.setUserAllocation(lvAllocated.SelectedItems[i].Text, false, ref err);
			}
            oAllocation.fireUpdateEvent();
		}
		/// <summary>
		/// Allocates every listed unallocated user one at a time, then calls fireUpdateEvent once
		/// after the loop.
		/// </summary>
		private void btAllocateAll_Click(object sender, EventArgs e)                                                           
		{
			string err = ""; 
			for (int i = lvUnallocated.Items.Count - 1 ; i >= 0; i--)
			{
                this.oAllocation.setUserAllocation(lvUnallocated.Items[i].Text, true, ref err);
			}
            oAllocation.fireUpdateEvent();
		}
		private void btUnAllocateAll_Click(object sender, EventArgs e)                                                           
		{
			string err = ""; 
			for (int i = lvAllocated.Items.Count - 1 ; i >= 0; i--)
			{
                this.oAllocation.setUserAllocation(lvAllocated.Items[i].Text, false, ref err);
			}
            oAllocation.fireUpdateEvent();
		}

		/// <summary>
		/// Redraws both lists and the labels whenever the allocation object raises its change
		/// event.
		/// </summary>
		private void oAllocation_allocationListChanged(object sender)
		{
			refreshUserList(this.lvUnallocated, this.lvAllocated);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.lblAllocationMaxValue = new System.Windows.Forms.Label();
			this.lblAllocationMax = new System.Windows.Forms.Label();
			this.lblAllocationCountValue = new System.Windows.Forms.Label();
			this.lblAllocationCountLeft = new System.Windows.Forms.Label();
			this.menuAllocated = new System.Windows.Forms.ContextMenu();
			this.menuUnallocated = new System.Windows.Forms.ContextMenu();
			this.lblUnallocated = new System.Windows.Forms.Label();
			this.lblAllocated = new System.Windows.Forms.Label();
			this.lvUnallocated = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.lvAllocated = new System.Windows.Forms.ListView();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.btUnAllocateAll = new System.Windows.Forms.Button();
			this.btUnAllocateEach = new System.Windows.Forms.Button();
			this.btAllocateEach = new System.Windows.Forms.Button();
			this.btAllocateAll = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lblAllocationMaxValue
			// 
			this.lblAllocationMaxValue.Location = new System.Drawing.Point(144, 403);
			this.lblAllocationMaxValue.Name = "lblAllocationMaxValue";
			this.lblAllocationMaxValue.Size = new System.Drawing.Size(72, 16);
			this.lblAllocationMaxValue.TabIndex = 12;
			this.lblAllocationMaxValue.Text = "0";
			this.lblAllocationMaxValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblAllocationMax
			// 
			this.lblAllocationMax.Location = new System.Drawing.Point(8, 403);
			this.lblAllocationMax.Name = "lblAllocationMax";
			this.lblAllocationMax.Size = new System.Drawing.Size(128, 16);
			this.lblAllocationMax.TabIndex = 11;
			this.lblAllocationMax.Tag = "@MAXIMUM";
			this.lblAllocationMax.Text = "lblAllocationMax";
			// 
			// lblAllocationCountValue
			// 
			this.lblAllocationCountValue.Location = new System.Drawing.Point(144, 379);
			this.lblAllocationCountValue.Name = "lblAllocationCountValue";
			this.lblAllocationCountValue.Size = new System.Drawing.Size(72, 16);
			this.lblAllocationCountValue.TabIndex = 10;
			this.lblAllocationCountValue.Text = "0";
			this.lblAllocationCountValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblAllocationCountLeft
			// 
			this.lblAllocationCountLeft.Location = new System.Drawing.Point(8, 379);
			this.lblAllocationCountLeft.Name = "lblAllocationCountLeft";
			this.lblAllocationCountLeft.Size = new System.Drawing.Size(128, 16);
			this.lblAllocationCountLeft.TabIndex = 9;
			this.lblAllocationCountLeft.Tag = "@DISK_REMAINING";
			this.lblAllocationCountLeft.Text = "lblAllocationCountLeft";
			// 
			// lblUnallocated
			// 
			this.lblUnallocated.Location = new System.Drawing.Point(8, 8);
			this.lblUnallocated.Name = "lblUnallocated";
			this.lblUnallocated.Size = new System.Drawing.Size(168, 16);
			this.lblUnallocated.TabIndex = 13;
			this.lblUnallocated.Tag = "@USERS_UNALLOC";
			this.lblUnallocated.Text = "Unallocated";
			// 
			// lblAllocated
			// 
			this.lblAllocated.Location = new System.Drawing.Point(223, 8);
			this.lblAllocated.Name = "lblAllocated";
			this.lblAllocated.Size = new System.Drawing.Size(168, 16);
			this.lblAllocated.TabIndex = 14;
			this.lblAllocated.Tag = "@USERS_ALLOC";
			this.lblAllocated.Text = "Allocated";
			// 
			// lvUnallocated
			// 
			this.lvUnallocated.AllowDrop = true;
			this.lvUnallocated.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1});
			this.lvUnallocated.ContextMenu = this.menuUnallocated;
			this.lvUnallocated.Location = new System.Drawing.Point(8, 32);
			this.lvUnallocated.Name = "lvUnallocated";
			this.lvUnallocated.Size = new System.Drawing.Size(170, 323);
			this.lvUnallocated.TabIndex = 15;
			this.lvUnallocated.UseCompatibleStateImageBehavior = false;
			this.lvUnallocated.View = System.Windows.Forms.View.Details;
			this.lvUnallocated.DragDrop += new System.Windows.Forms.DragEventHandler(this.lvUnallocated_DragDrop);
			this.lvUnallocated.DoubleClick += new System.EventHandler(this.lvUnallocated_DoubleClick);
			this.lvUnallocated.DragOver += new System.Windows.Forms.DragEventHandler(this.lvUnallocated_DragOver);
			this.lvUnallocated.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.lvUnallocated_ItemDrag);
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "";
			this.columnHeader1.Width = 152;
			// 
			// lvAllocated
			// 
			this.lvAllocated.AllowDrop = true;
			this.lvAllocated.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader2});
			this.lvAllocated.ContextMenu = this.menuAllocated;
			this.lvAllocated.Location = new System.Drawing.Point(225, 32);
			this.lvAllocated.Name = "lvAllocated";
			this.lvAllocated.Size = new System.Drawing.Size(170, 323);
			this.lvAllocated.TabIndex = 16;
			this.lvAllocated.UseCompatibleStateImageBehavior = false;
			this.lvAllocated.View = System.Windows.Forms.View.Details;
			this.lvAllocated.DragDrop += new System.Windows.Forms.DragEventHandler(this.lvAllocated_DragDrop);
			this.lvAllocated.DoubleClick += new System.EventHandler(this.lvAllocated_DoubleClick);
			this.lvAllocated.DragOver += new System.Windows.Forms.DragEventHandler(this.lvAllocated_DragOver);
			this.lvAllocated.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.lvAllocated_ItemDrag);
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "";
			this.columnHeader2.Width = 153;
			// 
			// btUnAllocateAll
			// 
			this.btUnAllocateAll.Image = global::Agora.Setup.Properties.Resources.media_step_back;
			this.btUnAllocateAll.Location = new System.Drawing.Point(185, 148);
			this.btUnAllocateAll.Name = "btUnAllocateAll";
			this.btUnAllocateAll.Size = new System.Drawing.Size(33, 33);
			this.btUnAllocateAll.TabIndex = 20;
			this.btUnAllocateAll.UseVisualStyleBackColor = true;
			this.btUnAllocateAll.Click += new System.EventHandler(this.btUnAllocateAll_Click);
			// 
			// btUnAllocateEach
			// 
			this.btUnAllocateEach.Image = global::Agora.Setup.Properties.Resources.navigate_left;
			this.btUnAllocateEach.Location = new System.Drawing.Point(185, 111);
			this.btUnAllocateEach.Name = "btUnAllocateEach";
			this.btUnAllocateEach.Size = new System.Drawing.Size(33, 33);
			this.btUnAllocateEach.TabIndex = 19;
			this.btUnAllocateEach.UseVisualStyleBackColor = true;
			this.btUnAllocateEach.Click += new System.EventHandler(this.btUnAllocateEach_Click);
			// 
			// btAllocateEach
			// 
			this.btAllocateEach.Image = global::Agora.Setup.Properties.Resources.navigate_right;
			this.btAllocateEach.Location = new System.Drawing.Point(185, 74);
			this.btAllocateEach.Name = "btAllocateEach";
			this.btAllocateEach.Size = new System.Drawing.Size(33, 33);
			this.btAllocateEach.TabIndex = 18;
			this.btAllocateEach.UseVisualStyleBackColor = true;
			this.btAllocateEach.Click += new System.EventHandler(this.btAllocateEach_Click);
			// 
			// btAllocateAll
			// 
			this.btAllocateAll.Image = global::Agora.Setup.Properties.Resources.media_step_forward;
			this.btAllocateAll.Location = new System.Drawing.Point(185, 37);
			this.btAllocateAll.Name = "btAllocateAll";
			this.btAllocateAll.Size = new System.Drawing.Size(33, 33);
			this.btAllocateAll.TabIndex = 17;
			this.btAllocateAll.UseVisualStyleBackColor = true;
			this.btAllocateAll.Click += new System.EventHandler(this.btAllocateAll_Click);
			// 
			// ctlUserAllocation
			// 
			this.AutoScroll = true;
			this.AutoScrollMinSize = new System.Drawing.Size(376, 384);
			this.Controls.Add(this.btUnAllocateAll);
			this.Controls.Add(this.btUnAllocateEach);
			this.Controls.Add(this.btAllocateEach);
			this.Controls.Add(this.btAllocateAll);
			this.Controls.Add(this.lvAllocated);
			this.Controls.Add(this.lvUnallocated);
			this.Controls.Add(this.lblAllocated);
			this.Controls.Add(this.lblUnallocated);
			this.Controls.Add(this.lblAllocationMaxValue);
			this.Controls.Add(this.lblAllocationMax);
			this.Controls.Add(this.lblAllocationCountValue);
			this.Controls.Add(this.lblAllocationCountLeft);
			this.Name = "ctlUserAllocation";
			this.Size = new System.Drawing.Size(414, 427);
			this.ResumeLayout(false);

		

		}

		#endregion


		#region Drag Stuff
		/// <summary>
		/// The designer wires these double-click handlers; each forwards to the matching _Event
		/// method above.
		/// </summary>
		private void lvUnallocated_DoubleClick(object sender, System.EventArgs e)
		{
			lvUnallocated_DoubleClick_Event(sender, e);
		}

		private void lvAllocated_DoubleClick(object sender, System.EventArgs e)
		{
			lvAllocated_DoubleClick_Event(sender, e);
		}

		
		/// <summary>
		/// dragSource is set before DoDragDrop because that call blocks until the drop ends, and
		/// the DragOver and DragDrop handlers read dragSource meanwhile rather than the dragged
		/// data.
		/// </summary>
		private void lvUnallocated_ItemDrag(object sender, ItemDragEventArgs e)                                                           
		{
			dragSource = lvUnallocated;
			lvUnallocated.DoDragDrop(lvUnallocated, DragDropEffects.Move);
		}
		
		private void lvAllocated_ItemDrag(object sender, ItemDragEventArgs e)                                                           
		{
			dragSource = lvAllocated;
			lvAllocated.DoDragDrop(lvAllocated, DragDropEffects.Move);
		}
		#endregion

	}
}
