/*
 * A Windows Forms control that builds two labelled text boxes at run time for editing entries of
 * an integer array of transaction limits: the General box maps to index 1 and the Cube box to
 * index 3. setData hands in the array without copying it, so edits reach the caller's array. The
 * Load event copies the values into the boxes, each text change parses its box and writes the
 * result back at the index held in the box's Tag, and getData returns that same array.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
	public class ctlUserProfileProductTransLimitMONO : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.Container components = null;

		private int[]				transLimits						= null;
		private UserProfile			oUserProfile					= null;
		private bool				init							= false;


		private void InitializeComponent()
		{
			this.SuspendLayout();
			//
			// ctlUserProfileProductTransLimitMONO
			//
			this.Name = "ctlUserProfileProductTransLimitMONO";
			this.Size = new System.Drawing.Size(376, 328);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// populate_Controls runs before the Load handler is attached, so the named text boxes
		/// exist when that handler looks them up by Name.
		/// </summary>
		public ctlUserProfileProductTransLimitMONO(UserProfile oUserProfile)
		{
			this.oUserProfile	= oUserProfile;
			this.InitializeComponent();
			populate_Controls();
			this.Load				+= new EventHandler(ctlUserProfileProductTransLimit_Load);
			this.Dock				= DockStyle.Fill;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				this.Load			-= new EventHandler(ctlUserProfileProductTransLimit_Load);

				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// setData must be called before the control loads, because the text boxes are filled from
		/// transLimits.
		/// </summary>
		private void ctlUserProfileProductTransLimit_Load(object sender, EventArgs e)
		{
			populateCheckedList();
		}

		public void setData(int[] vals)
		{
			this.transLimits			= vals;
		}

		public int[] getData()
		{
			return transLimits;
		}

		private void populate_Controls()
		{
			Label[] lbl						= new Label[2];
			Label[] lblProduct				= new Label[2];
			TextBox[] tx					= new TextBox[2];
			this.SuspendLayout();
			lbl[0]							= new Label();
			lbl[0].Name						= "lblApplication";
			lbl[0].Text						= "Application";
			lbl[0].TextAlign				= ContentAlignment.MiddleCenter;
			lbl[0].Size						= new Size(80, 18);

			lbl[1]							= new Label();
			lbl[1].Name						= "lblTransLimit";
			lbl[1].Text						= "Transaction Limit";
			lbl[1].TextAlign				= ContentAlignment.MiddleCenter;
			lbl[1].Size						= new Size(200, 18);

			lblProduct[0]					= new Label();
			lblProduct[0].Name				= "lblGeneral";
			lblProduct[0].Text				= "General";
			lblProduct[0].TextAlign			= ContentAlignment.MiddleCenter;
			lblProduct[0].Size				= new Size(80, 18);

			lblProduct[1]					= new Label();
			lblProduct[1].Name				= "lblCube";
			lblProduct[1].Text				= "Cube";
			lblProduct[1].TextAlign			= ContentAlignment.MiddleCenter;
			lblProduct[1].Size				= new Size(80, 18);

			tx[0]							= new TextBox();
			tx[0].Name						= "txtGeneral";
			tx[0].Size						= new Size(200, 18);
			
			tx[1]							= new TextBox();
			tx[1].Name						= "txtCube";
			tx[1].Size						= new Size(200, 18);
			
			lbl[0].Location					= new Point(10, 5);
			lbl[1].Location					= new Point(100, 5);
			lblProduct[0].Location			= new Point(10, 30);
			lblProduct[1].Location			= new Point(10, 50);
			tx[0].Location					= new Point(100, 30);
			tx[1].Location					= new Point(100, 50);

			this.Controls.AddRange(lbl);
			this.Controls.AddRange(lblProduct);
			this.Controls.AddRange(tx);

			tx[0].TextChanged				+= new EventHandler(txL_TextChanged);
			tx[1].TextChanged				+= new EventHandler(txL_TextChanged);

			this.ResumeLayout(false);	
		}

		private void populateCheckedList()
		{
			init							= true;
			
			// Tag is set before Text because assigning Text raises TextChanged, whose handler
			// reads Tag to find the array index; the value just shown is written straight back.
			this.Controls["txtGeneral"].Tag			= 1.ToString();
			this.Controls["txtGeneral"].Text		= Convert.ToString(transLimits[1]);
			
			this.Controls["txtCube"].Tag			= 3;
			this.Controls["txtCube"].Text			= Convert.ToString(transLimits[3]);
						
			init							= false;
			
		}


		/// <summary>
		/// Writes the parsed text into transLimits at the index stored in the box's Tag, whether
		/// the Tag is a string or an int; for example, typing 500 in the Cube box stores
		/// transLimits[3] = 500. Text that is not an integer, including an empty box, shows a
		/// message and leaves the array unchanged.
		/// </summary>
		private void txL_TextChanged(object sender, EventArgs e)
		{
			try 
			{
				TextBox tx				= (TextBox) sender;
				int val					= Convert.ToInt32(tx.Text);
				transLimits[int.Parse(tx.Tag.ToString())]	= val;
			}
			catch (Exception) 
			{
				MessageBox.Show("Transaction Limit is invalid");
			}
		}

	}
}
