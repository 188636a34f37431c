/*
 * Declares a user control that shows a details list filling the control, with columns added in the
 * order product module, currently allocated, allocation max, and keeps the UserAllocation passed
 * in at construction. Its Load handler and populateData have no statements.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for ctlUserAllocationOverview.
	/// </summary>
	public class ctlUserAllocationOverview : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.ColumnHeader col1;
		private System.Windows.Forms.ColumnHeader col3;
		private System.Windows.Forms.ColumnHeader col2;
		private System.ComponentModel.Container components = null;
		private UserAllocation oUserAllocation;
		/// <summary>
		/// The reference is stored before InitializeComponent runs; the Load handler attached here
		/// is detached again in Dispose.
		/// </summary>
		public ctlUserAllocationOverview(UserAllocation oUserAllocation)
		{
			this.oUserAllocation = oUserAllocation;
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.Load+=new EventHandler(ctlUserAllocationOverview_Load);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				this.Load-=new EventHandler(ctlUserAllocationOverview_Load);
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.listView1 = new System.Windows.Forms.ListView();
			this.col1 = new System.Windows.Forms.ColumnHeader();
			this.col3 = new System.Windows.Forms.ColumnHeader();
			this.col2 = new System.Windows.Forms.ColumnHeader();
			this.SuspendLayout();
			// 
			// listView1
			// 
			this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						this.col1,
																						this.col2,
																						this.col3});
			this.listView1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listView1.FullRowSelect = true;
			this.listView1.Location = new System.Drawing.Point(0, 0);
			this.listView1.Name = "listView1";
			this.listView1.Size = new System.Drawing.Size(312, 328);
			this.listView1.TabIndex = 0;
			this.listView1.View = System.Windows.Forms.View.Details;
			// 
			// col1
			// 
			this.col1.Text = "Product Module";
			this.col1.Width = 114;
			// 
			// col3
			// 
			this.col3.Text = "Allocation Max";
			this.col3.Width = 92;
			// 
			// col2
			// 
			this.col2.Text = "Currently Allocated";
			this.col2.Width = 99;
			// 
			// ctlUserAllocationOverview
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.listView1});
			this.Name = "ctlUserAllocationOverview";
			this.Size = new System.Drawing.Size(312, 328);
			this.ResumeLayout(false);

		}
		#endregion

		private void ctlUserAllocationOverview_Load(object sender, EventArgs e)
		{
		}

		public void populateData()
		{


		}
	}
}
