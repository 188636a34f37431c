/*
 * A Windows Forms user control for viewing and editing the licence details of one product module.
 * The caller passes in the module and a culture through setData, then the Load handler copies the
 * module's fields into the editors through populateData, and getData writes the edited values back
 * into that same module object and returns it. The Save button only raises the saved event, so the
 * caller collects the edits by calling getData. setData has to run before the control loads,
 * because populateData reads the module and, for one application, the culture.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    public partial class ctlSerialisationEditVision : ctlSerialisationEditBase
    {
        #region Private Fields
        /// <summary>
        /// Culture kept from setData. It is used here only to translate the user count label.
        /// </summary>
        private csCulture oCulture;
        private bool IsRunningWithMONO;
        #endregion

        #region Constructors
        public ctlSerialisationEditVision(bool IsRunningWithMONO)
        {
            InitializeComponent();
            this.IsRunningWithMONO = IsRunningWithMONO;

            Load += new EventHandler(ctlSerialisationEdit_Load);

            cmdSave.Click += new EventHandler(cmdSave_Click);

            if (this.IsRunningWithMONO)
            {
                // Just to make sure for MONO the text does not get shorted
                cmdSave.Text = "Save";
            }

            // Set Anchors
            txtCode.Anchor
                = AnchorStyles.Top
                | AnchorStyles.Left | AnchorStyles.Right;

            txtEndUser.Anchor
                = AnchorStyles.Top
                | AnchorStyles.Left | AnchorStyles.Right;

            txtLicNo.Anchor
                = AnchorStyles.Top
                | AnchorStyles.Left | AnchorStyles.Right;

            txtNumUsers.Anchor
                = AnchorStyles.Top
                | AnchorStyles.Left | AnchorStyles.Right;

            txtSupplier.Anchor
                = AnchorStyles.Top
                | AnchorStyles.Left | AnchorStyles.Right;

            txtWarning.Anchor
                = AnchorStyles.Top
                | AnchorStyles.Left | AnchorStyles.Right;

            dtExpiry.Anchor
                = AnchorStyles.Top
                | AnchorStyles.Left | AnchorStyles.Right;

            // The Save button is pinned to the bottom right corner, so with Fill docking it stays
            // in that corner while the text fields stretch horizontally.
            cmdSave.Anchor
                = AnchorStyles.Bottom
                | AnchorStyles.Right;

            lblExpiryDays.Anchor 
                = AnchorStyles.Top 
                | AnchorStyles.Right;

            Dock = System.Windows.Forms.DockStyle.Fill;
        }

        #endregion

        #region Public Methods

        public override void setData(csDtoProductModuleItem module, Image im, csCulture culture)
        {
            this.module = module;

            oCulture = culture;

            // Load product icon image
            Image icon = new Bitmap(im);
            // The picture box shows a new Bitmap built from im, not the caller's image object
            // itself.
            picProductIcon.Image = icon;
        }

        /// <summary>
        /// Hiding the icon does not move the other controls, so their fixed positions leave the
        /// icon area empty.
        /// </summary>
        public override void setData(csDtoProductModuleItem module, csCulture culture)
        {
            this.module = module;

            oCulture = culture;

            // Hide product icon image
            picProductIcon.Visible = false;
        }

        public override csDtoProductModuleItem getData()
        {
            // Assign the details to the module
            module.Licensee = txtEndUser.Text;
            module.LicenseeNo = txtLicNo.Text;
            module.SoftwareSupplier = txtSupplier.Text;
            module.ExpiryDate = dtExpiry.Value;
            module.ExpiresSoonDays = Convert.ToInt32(txtWarning.Value);
            module.SerialKey = txtCode.Text;
            module.Category = LS_PRODUCT_SERIAL_MODULE_CAT.LS_PRODUCT_CAT_SERIAL;

            // Outside concurrent mode the spinner is hidden, and 0 is stored whatever it holds.
            if (module.UserConcurrentMode)
            {
                // The value is parsed from the spinner's text, which the spinner limits to 0
                // through 9999.
                module.Application[18].UserMax = Convert.ToInt32(txtNumUsers.Text);
            }
            else
            {
                module.Application[18].UserMax = 0;
            }
            return module;
        }

        #endregion

        #region Private Methods
        private void ctlSerialisationEdit_Load(object sender, EventArgs e)
        {
            populateData();
        }

        protected override void populateData()
        {
            txtEndUser.Text = module.Licensee;
            txtLicNo.Text = module.LicenseeNo;
            txtSupplier.Text = module.SoftwareSupplier;

            try
            {
                // Setting Value throws if the module's date falls outside the picker's
                // MinDate..MaxDate range, so the picker then falls back to its earliest allowed
                // date.
                dtExpiry.Value = module.ExpiryDate;
            }
            catch
            {
                dtExpiry.Value = dtExpiry.MinDate;
            }

            // The user count controls are hidden by default and shown only in concurrent mode,
            // matching the rule getData follows.
            lblUserCount.Visible = false;
            txtNumUsers.Visible = false;

            // This relabelling reads oCulture, so it depends on setData having run first.
            if (module.MapsToApplication == csEngineConstants.LS_APPLICATION.LS_APP_EVENT_MASTER_WEBAPP)
            {
                String s = "@SESSION_NUMBER";
                
                lblUserCount.Text = oCulture.TransMesPlus(s);
            }

            if (module.UserConcurrentMode)
            {
                lblUserCount.Visible = true;
                txtNumUsers.Visible = true;
                txtNumUsers.Text = Convert.ToString(module.Application[18].UserMax);
            }

            // The warning days are clamped to the spinner's maximum. For example, 400 days shows
            // as 365, and getData then saves 365 as ExpiresSoonDays.
            if (txtWarning.Maximum < (Decimal)module.WarningNoOfDays)
            {
                txtWarning.Value = txtWarning.Maximum;
            }
            else
            {
                txtWarning.Value = (Decimal)module.WarningNoOfDays;
            }

            txtCode.Text = module.SerialKey;
        }

        private void cmdSave_Click(object sender, EventArgs e)
        {
            // Nothing is copied into the module here. Listeners must call getData to collect the
            // edits.
            raiseSavedEvent();
        }

        #endregion
    }
}
