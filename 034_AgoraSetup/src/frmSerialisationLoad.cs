/*
 * Lets the user pick which modules from a loaded licence file get applied. The caller hands in the
 * file contents with setSerialisationList before showing the dialog. On Load, each module is
 * checked against the products on the server, and only those that match are listed, pre-checked.
 * Ticking or unticking a row updates that module's selected flag in the same data object, which
 * the caller reads back with getSerialisationList after OK.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmSerialisationLoad.
	/// </summary>
	public class frmSerialisationLoad : System.Windows.Forms.Form
	{
		private Serialisation oSerialisation;
		private Agora.Gateway.csCulture oCulture;
		private LsSerialWork oData;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.ColumnHeader colSerialisationProduct;
		private System.Windows.Forms.ColumnHeader colSerialisationExpiry;
		private System.Windows.Forms.ColumnHeader colSerialisationSupplier;
		private System.Windows.Forms.ColumnHeader colSerialisationCode;
		private System.Windows.Forms.ColumnHeader colSerialisationAuthorProduct;
		private System.Windows.Forms.ListView lvSerialisationLoad;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components;

		/// <summary>
		/// The Serialisation object supplies both the culture used for the column captions and the
		/// icon for the window.
		/// </summary>
		public frmSerialisationLoad(Serialisation oSerialisation)
		{
			this.oSerialisation = oSerialisation;
			oCulture = oSerialisation.oCulture;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            Icon = oSerialisation.icon;

            Load += new System.EventHandler(this.frmSerialisationLoad_Load);
            lvSerialisationLoad.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvSerialisationLoad_ItemCheck);

			// These run after InitializeComponent so that they replace the English captions set by
			// the designer.
			colSerialisationProduct.Text = oCulture.TransMesPlus("@PRODUCT");
			colSerialisationCode.Text = oCulture.TransMesPlus("@SERIAL_CODE");
			colSerialisationExpiry.Text = oCulture.TransMesPlus("@EXPIRY_DATE");
			colSerialisationSupplier.Text = oCulture.TransMesPlus("@SOFT_SUPPLIER");
			colSerialisationAuthorProduct.Text = oCulture.TransMesPlus("@PRODUCT_ATH_RG");			

		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
                // Detaches the two handlers attached in the constructor.
                Load -= new System.EventHandler(this.frmSerialisationLoad_Load);
                lvSerialisationLoad.ItemCheck -= new System.Windows.Forms.ItemCheckEventHandler(this.lvSerialisationLoad_ItemCheck);
                if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.lvSerialisationLoad = new System.Windows.Forms.ListView();
			this.colSerialisationProduct = new System.Windows.Forms.ColumnHeader();
			this.colSerialisationExpiry = new System.Windows.Forms.ColumnHeader();
			this.colSerialisationSupplier = new System.Windows.Forms.ColumnHeader();
			this.colSerialisationCode = new System.Windows.Forms.ColumnHeader();
			this.colSerialisationAuthorProduct = new System.Windows.Forms.ColumnHeader();
			this.cmdOK = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lvSerialisationLoad
			// 
			this.lvSerialisationLoad.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.lvSerialisationLoad.CheckBoxes = true;
			this.lvSerialisationLoad.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																								   this.colSerialisationProduct,
																								   this.colSerialisationExpiry,
																								   this.colSerialisationSupplier,
																								   this.colSerialisationCode,
																								   this.colSerialisationAuthorProduct});
			this.lvSerialisationLoad.Location = new System.Drawing.Point(0, 0);
			this.lvSerialisationLoad.Name = "lvSerialisationLoad";
			this.lvSerialisationLoad.Size = new System.Drawing.Size(412, 262);
			this.lvSerialisationLoad.TabIndex = 0;
			this.lvSerialisationLoad.UseCompatibleStateImageBehavior = false;
			this.lvSerialisationLoad.View = System.Windows.Forms.View.Details;
			// 
			// colSerialisationProduct
			// 
			this.colSerialisationProduct.Text = "Product";
			this.colSerialisationProduct.Width = 118;
			// 
			// colSerialisationExpiry
			// 
			this.colSerialisationExpiry.Text = "Expiry Date";
			this.colSerialisationExpiry.Width = 75;
			// 
			// colSerialisationSupplier
			// 
			this.colSerialisationSupplier.Text = "Software Supplier";
			this.colSerialisationSupplier.Width = 103;
			// 
			// colSerialisationCode
			// 
			this.colSerialisationCode.Text = "Serialisation Code";
			this.colSerialisationCode.Width = 100;
			// 
			// colSerialisationAuthorProduct
			// 
			this.colSerialisationAuthorProduct.Text = "Author Product Licence Key";
			this.colSerialisationAuthorProduct.Width = 116;
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.cmdOK.Location = new System.Drawing.Point(242, 268);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(75, 25);
			this.cmdOK.TabIndex = 5;
			this.cmdOK.Tag = "@OK";
			this.cmdOK.Text = "OK";
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(323, 268);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 25);
			this.cmdCancel.TabIndex = 4;
			this.cmdCancel.Tag = "@CANCEL";
			this.cmdCancel.Text = "Cancel";
			// 
			// frmSerialisationLoad
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(410, 293);
			this.Controls.Add(this.cmdOK);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.lvSerialisationLoad);
			this.Name = "frmSerialisationLoad";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "@SERIALISATION";
			this.Text = "frmSerialisationLoad";
			this.ResumeLayout(false);

		}


        //Load event handler
		private void frmSerialisationLoad_Load(object sender, System.EventArgs e)
		{
			this.populateSerialisationList(lvSerialisationLoad);
		}
		
		
        //sets private LsSerialWork value
		internal void setSerialisationList(LsSerialWork serialData)
		{
			// Must be called before the form loads, because the Load handler reads oData straight
			// away.
			oData = serialData;
		}

        //gets private LsSerialWork value
		internal LsSerialWork getSerialisationList()
		{
			// Returns the same object that was passed in, with its selected flags changed in
			// place.
			return oData;
		}


        //populate the list view with product information
		private void populateSerialisationList(System.Windows.Forms.ListView lv)
		{
            for(int i = 0; i < oData.details.count; i++)
            {
                System.Windows.Forms.ListViewItem lvItem = new ListViewItem(oData.details.item[i].description);
                lvItem.SubItems.Add(oData.details.item[i].expiryDate.ToShortDateString());
                lvItem.SubItems.Add(oData.details.item[i].softwareSupplier);
                lvItem.SubItems.Add(oData.details.item[i].serialKey);
                lvItem.SubItems.Add(oData.details.item[i].AuthorProductRegistration);
                // Sub-items 5 and 6 go beyond the five columns, so they are not shown; the
                // ItemCheck handler reads them to find the module again.
                lvItem.SubItems.Add(oData.details.item[i].productCode);
                lvItem.SubItems.Add(Convert.ToString(oData.details.item[i].moduleID));
                
                // Modules with no matching product code and module ID on the server are never
                // listed, and their flag is cleared so they are not applied. Any error from the
                // check is thrown out of the Load handler.
                if(oSerialisation.getIsModuleValid(oData.details.item[i]))
                {
                    lvItem.Checked = true;
                    oData.details.item[i].selected = true;
                    lv.Items.Add(lvItem);
                }
                else
                {
                    oData.details.item[i].selected = false;
                }
            }
		}


        //checklist event handler
		private void lvSerialisationLoad_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
		{
			// The row index cannot be used as an index into details, because rows were skipped.
			// For example, if item 0 failed the check, row 0 shows item 1.
			string pCode = lvSerialisationLoad.Items[e.Index].SubItems[5].Text;
            short mID = Convert.ToInt16(lvSerialisationLoad.Items[e.Index].SubItems[6].Text);

            for (int i = 0; i < oData.details.count; i++)
            {
                if(oData.details.item[i].productCode == pCode && oData.details.item[i].moduleID == mID)
                {
                     // The handler runs before the check state changes, so it uses NewValue. Every
                     // entry with the same code and ID is updated.
                     oData.details.item[i].selected = e.NewValue == CheckState.Checked;
                }
            }
		}
	}
}
