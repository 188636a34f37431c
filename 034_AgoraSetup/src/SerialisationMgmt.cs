/*
 * Lets a user pick installed products from a checkbox list and uninstall them, and hosts an editor
 * for one product module's serialisation settings. FentenoUninstall fetches the product list from
 * the server once, in its constructor. The form reads that list, its icon and its culture from the
 * FentenoUninstall instance it is given, so setIcon has to run before the form is built. When OK
 * is clicked, the form passes each checked row's code to uninstallFenteno. ctlSerialisation is
 * built first and then given a module through setModule; it forwards each save event from its
 * editor to Serialisation.saveModuleSerialisation.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using Agora.Gateway;
using System.DirectoryServices;
using Agora.Engine;
using System.IO;
using Agora.Common;

namespace Agora.Setup
{
	public class frmFentenoUninstall : System.Windows.Forms.Form
	{
        private System.Windows.Forms.Button cmdOK;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.ColumnHeader colFentenoUninstallProduct;
        private System.Windows.Forms.ColumnHeader colFentenoUninstallType;
        private System.Windows.Forms.ColumnHeader colFentenoUninstallConnection;
        private System.Windows.Forms.ListView lvAlrivik;
        private System.Windows.Forms.ContextMenu menuList;
        private System.Windows.Forms.ImageList imageList;
        private System.ComponentModel.IContainer components;
        private FentenoUninstall oUninstall;
        private csCulture oCulture;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lvAlrivik = new System.Windows.Forms.ListView();
            this.colFentenoUninstallProduct = new System.Windows.Forms.ColumnHeader();
            this.colFentenoUninstallType = new System.Windows.Forms.ColumnHeader();
            this.colFentenoUninstallConnection = new System.Windows.Forms.ColumnHeader();
            this.menuList = new System.Windows.Forms.ContextMenu();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lvAlrivik
            // 
            this.lvAlrivik.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lvAlrivik.CheckBoxes = true;
            this.lvAlrivik.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFentenoUninstallProduct,
            this.colFentenoUninstallType,
            this.colFentenoUninstallConnection});
            this.lvAlrivik.ContextMenu = this.menuList;
            this.lvAlrivik.Location = new System.Drawing.Point(0, 0);
            this.lvAlrivik.Name = "lvAlrivik";
            this.lvAlrivik.Size = new System.Drawing.Size(410, 259);
            this.lvAlrivik.SmallImageList = this.imageList;
            this.lvAlrivik.TabIndex = 0;
            this.lvAlrivik.UseCompatibleStateImageBehavior = false;
            this.lvAlrivik.View = System.Windows.Forms.View.Details;
            // 
            // colFentenoUninstallProduct
            // 
            this.colFentenoUninstallProduct.Text = "Product";
            this.colFentenoUninstallProduct.Width = 127;
            // 
            // colFentenoUninstallType
            // 
            this.colFentenoUninstallType.Text = "Database";
            this.colFentenoUninstallType.Width = 70;
            // 
            // colFentenoUninstallConnection
            // 
            this.colFentenoUninstallConnection.Text = "Connection String";
            this.colFentenoUninstallConnection.Width = 236;
            // 
            // imageList
            // 
            this.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.imageList.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOK.Location = new System.Drawing.Point(242, 265);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 25);
            this.cmdOK.TabIndex = 1;
            this.cmdOK.Tag = "@OK";
            this.cmdOK.Text = "OK";
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(323, 265);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 25);
            this.cmdCancel.TabIndex = 2;
            this.cmdCancel.Tag = "@CANCEL";
            this.cmdCancel.Text = "Cancel";
            // 
            // frmFentenoUninstall
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(410, 293);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.lvAlrivik);
            this.MinimumSize = new System.Drawing.Size(418, 327);
            this.Name = "frmFentenoUninstall";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "@UNINSTALL_SV&";
            this.Text = "frmFentenoUninstall";
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Takes the icon and culture from oUninstall at construction, so later changes to them do
        /// not reach this form. OK starts disabled and is enabled only by the ItemCheck handler
        /// once some row is checked.
        /// </summary>
        public frmFentenoUninstall(FentenoUninstall oUninstall, ref string err)
		{
            err = "";
			InitializeComponent();
            this.Icon = oUninstall.icon;
            this.oUninstall = oUninstall;
            oCulture = oUninstall.oCulture;
            this.Load += new EventHandler(frmFentenoUninstall_Load);
            this.cmdCancel.Click += new EventHandler(cmdCancel_Click);
            this.cmdOK.Click += new EventHandler(cmdOK_Click);
            this.lvAlrivik.ItemCheck+=new ItemCheckEventHandler(lvAlrivik_ItemCheck);
            colFentenoUninstallConnection.Text = oCulture.TransMesPlus("@CONNECT_STR");
            colFentenoUninstallProduct.Text = oCulture.TransMesPlus("@PRODUCT");
            colFentenoUninstallType.Text = oCulture.TransMesPlus("@DB");
            cmdOK.Enabled = false;
        }

        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                // Detaches the handlers that the constructor attached before the components are
                // disposed.
                this.Load -= new EventHandler(frmFentenoUninstall_Load);
                this.cmdCancel.Click -= new EventHandler(cmdCancel_Click);
                this.cmdOK.Click -= new EventHandler(cmdOK_Click);

                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        private void frmFentenoUninstall_Load(object sender, System.EventArgs e)
        {
			string err="";
			// The list is filled on Load rather than in the constructor, so the form's handle
			// exists when the rows and images are added.
			populateFentenoUninstallList(this.lvAlrivik, ref err);
			buildMenu(this.menuList);
        }

        private void buildMenu(ContextMenu m)
        {
            MenuItem item = new MenuItem(oCulture.TransMesPlus("@SELECT_ALL"));
            item.Click+=new EventHandler(selectAll);
            m.MenuItems.Add(item);
            item = new MenuItem(oCulture.TransMesPlus("@SELECT_NONE"));
            item.Click += new EventHandler(selectNone);
            m.MenuItems.Add(item);
        }

		/// <summary>
		/// Clears and rebuilds both the image list and the rows together, because each row finds
		/// its icon by position in the image list.
		/// </summary>
		private void populateFentenoUninstallList(ListView lv, ref string err)
		{
            err = "";
            try
            {
                imageList.Images.Clear();
                lv.Items.Clear();
                csDtoProductItem[] productList=oUninstall.getProductList();
                for(int i=0;i<productList.Length;i++)
                {
                    // Adds exactly one image per product so that image index i matches product i.
                    // For example, products A (with an icon) and B (without one) give images [A's
                    // icon, blank], and B's row uses index 1.
                    byte[] imgBuff = productList[i].Branding.IconSmall;
                    if (imgBuff != null)
                    {
                        System.IO.Stream stream = new System.IO.MemoryStream(imgBuff);
                        imageList.Images.Add(Image.FromStream(stream));
                    }
                    else
                    {
                        // A blank bitmap of the list's image size keeps later indices aligned when
                        // a product has no small icon.
                        imageList.Images.Add(new Bitmap(imageList.ImageSize.Width, imageList.ImageSize.Height));
                    }
                    // The row text is the product code; cmdOK_Click later passes it back as the
                    // key for uninstalling.
                    ListViewItem item = new ListViewItem(productList[i].Code);    
                    item.ImageIndex = i;
                    item.SubItems.Add(productList[i].Connection.ToString());
                    item.SubItems.Add(productList[i].Connection.ToString());
                    item.Checked = false;
                    lv.Items.Add(item);
                }

            }catch(Exception error)
            {
                err = error.Message;
            }
		}

        private void cmdCancel_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Because the button's DialogResult is OK, the form closes after this handler runs.
        /// Checked rows are uninstalled one by one, in list order.
        /// </summary>
        private void cmdOK_Click(object sender, EventArgs e)
        {
            string err="";
            try
            {
                for (int i = 0; i < lvAlrivik.Items.Count; i++)
                {
                    if (lvAlrivik.Items[i].Checked)
                    {
                        oUninstall.uninstallFenteno(lvAlrivik.Items[i].Text, ref err);
                    }
                }
            }catch(Exception ex)
            {
                MessageBox.Show(ex.Message, "Fenteno Uninstall Error");
            }
            
        }

        /// <summary>
        /// ItemCheck fires before the item's Checked value changes, so the row at e.Index still
        /// shows its old state. That is why it is skipped and e.NewValue is used in its place.
        /// </summary>
        private void lvAlrivik_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (e.NewValue == CheckState.Checked)
            {
                cmdOK.Enabled = true;
                return;
            }
            // Unchecking leaves OK enabled only if another row is still checked. For example, with
            // rows 0 and 1 where only row 1 is checked, unchecking row 1 finds no other checked
            // row and disables OK.
            for (int i = 0; i < lvAlrivik.Items.Count; i++)
            {
                if (e.Index != i && lvAlrivik.Items[i].Checked)
                {
                    cmdOK.Enabled = true;
                    return;
                }
            }
            cmdOK.Enabled = false;
        }

        private void selectAll(object sender, EventArgs e)
        {
            // Setting Checked on each item raises ItemCheck, which keeps OK's enabled state in
            // step.
            for (int i = 0; i < lvAlrivik.Items.Count; i++)
            {
                lvAlrivik.Items[i].Checked = true;
            }
        }
        private void selectNone(object sender, EventArgs e)
        {
            for (int i = 0; i < lvAlrivik.Items.Count; i++)
            {
                lvAlrivik.Items[i].Checked = false;
            }
        }
    }
    public class FentenoUninstall
    {
        csAgora oAgora;
        public csCulture oCulture;
        private ArrayList productList;
        public Icon icon;

        /// <summary>
        /// Errors are never thrown to the caller. A failed product fetch leaves err non-empty and
        /// the list empty or partly filled, so callers must check err.
        /// </summary>
        public FentenoUninstall(csAgora oAgora, ref string err)
        {
            err = "";
            try
            {
                this.oAgora = oAgora;
                oCulture = oAgora.Culture;
                productList = new ArrayList();
                refreshProductList(productList, ref err);
                if (err!="") throw new Exception(err);
            }catch(Exception e)
            {
                err = e.Message;
            }
        }
        public void setIcon(Icon i)
        {
            icon = i;
        }
        /// <summary>
        /// Turns any exception from the server removal into a message in err, cleared to "" first
        /// so that "" means success.
        /// </summary>
        public void uninstallFenteno(string code, ref string err)
        {
            err = "";
            try
            {
                removeFentenoFromServer(code, ref err);
                if (err != "")
                {
                    throw new Exception(err);
                }
            }catch(Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Returns a snapshot of the list loaded at construction, typed as an array; it does not
        /// query the server again.
        /// </summary>
        public csDtoProductItem[] getProductList()
        {
            return (csDtoProductItem[])productList.ToArray(typeof(csDtoProductItem));
        }
        private void refreshProductList(ArrayList list, ref string err)
        {
            try
            {
                // Clears the list first so that a refresh replaces the contents rather than
                // appending to them.
                list.Clear();
                csDtoProductItem[] productList = oAgora.Fenteno.Product.ListGet(true, false, true, false).Item;
                for (int i = 0; i < productList.Length; i++)
                {
                    list.Add(productList[i]);
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        private void removeFentenoFromServer(string code, ref string err)
        {
            err = "";
            try
            {
                // A false return from the server is turned into a translated not-found message
                // naming the product code. The throw then routes that message through the same
                // catch as real exceptions.
                if (!oAgora.Fenteno.Product.Uninstall(code)) err = oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", code);
                if (err != "") throw new Exception(err);
            }catch(Exception e)
            {
                err = e.Message;
            }
        }
    }
    public class ctlSerialisation : System.Windows.Forms.UserControl
    {
        System.Windows.Forms.Panel SerialisationOptionsPanel;

        private System.ComponentModel.Container components = null;
        private Serialisation oSerialisation;
        private SetupMain oMain;
        private bool IsRunningWithMONO = false;

        private void InitializeComponent()
        {
            this.SerialisationOptionsPanel = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // SerialisationOptionsPanel
            // 
            this.SerialisationOptionsPanel.AutoScroll = true;
            this.SerialisationOptionsPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SerialisationOptionsPanel.Location = new System.Drawing.Point(0, 0);
            this.SerialisationOptionsPanel.Name = "SerialisationOptionsPanel";
            this.SerialisationOptionsPanel.Size = new System.Drawing.Size(392, 368);
            this.SerialisationOptionsPanel.TabIndex = 2;
            // 
            // ctlSerialisation
            // 
            this.Controls.Add(this.SerialisationOptionsPanel);
            this.Name = "ctlSerialisation";
            this.Size = new System.Drawing.Size(392, 368);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Hold the module most recently passed to setModule; moduleID starts at 1 until then.
        /// </summary>
        private string productCode = "";
        private short moduleID = 1;

        public ctlSerialisation(Serialisation serialisationObject, SetupMain setupObj, ref string err)
		{
			InitializeComponent();
            oSerialisation = serialisationObject;
            oMain = setupObj;
           
            this.Dock = DockStyle.Fill;
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
            if (disposing)
            {
                for (int i = 0; i < this.SerialisationOptionsPanel.Controls.Count; i++)
                {
                    this.SerialisationOptionsPanel.Controls[i].Dispose();
                }

                if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        /// <summary>
        /// Looks up the module and its product, picks an editor type by product code, fills it and
        /// adds it to the panel. Each call adds one more editor, so calling it twice leaves two
        /// editors in the panel.
        /// </summary>
        public void setModule(string productCode, short moduleID, bool IsRunningWithMONO, ref string err)
        {
            this.productCode = productCode;
            this.moduleID = moduleID;
            this.IsRunningWithMONO = IsRunningWithMONO;
            
            csDtoProductModuleItem moduleDetails = this.oSerialisation.getProductModule(productCode, moduleID, ref err);
            csDtoProductItem productDetails = this.oSerialisation.getProduct(productCode, ref err);

            // The single err check comes after both lookups. On error the method returns before
            // any editor is created or its save event is wired.
            if (err != "") return; //no modules yet

            ctlSerialisationEditBase serEditControl = null;

            //Detect and load Vision splash screen versions
            if (productCode == "Vision")
            {
                serEditControl = new ctlSerialisationEditVision(this.IsRunningWithMONO);
            }
            else
            {
                serEditControl = new ctlSerialisationEditFenteno(oMain.oCulture, this.IsRunningWithMONO);
            }

            // Without a large icon, the setData overload that takes no image is used; otherwise
            // the icon bytes are decoded into an Image first.
            if (productDetails.Branding.IconLarge == null)
            {
                serEditControl.setData(moduleDetails, oMain.oCulture);
            }
            else
            {
                serEditControl.setData(moduleDetails, System.Drawing.Image.FromStream(new System.IO.MemoryStream(productDetails.Branding.IconLarge)), oMain.oCulture);
            }

            serEditControl.serialisationDetailsSave += new SerialisationDetailsHandler(serEdit_serialisationDetailsSave);

            this.SerialisationOptionsPanel.Controls.Add(serEditControl);
        }

        /// <summary>
        /// The sender is the editor that raised the event, and getData supplies the edited module
        /// to save.
        /// </summary>
        private void serEdit_serialisationDetailsSave(object sender)
        {
            string err = "";

            csDtoProductModuleItem mod = ((ctlSerialisationEditBase)sender).getData();

            oSerialisation.saveModuleSerialisation(mod, ref err);
        }
    }
}
