/*
 * Edits the licence fields of one product module. setData stores the module and, in one overload,
 * an icon. The Load event then copies the module's values into the fields. getData writes the
 * field values back into that same module object and returns it. The Save button only raises the
 * base saved event and reads nothing itself.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// Licence details of a Fenteno (non-Vision) product module: licensee, licence number,
    /// supplier, expiry, warning days and serial key.
    /// </summary>
    public class ctlSerialisationEditFenteno : ctlSerialisationEditBase
    {
        private csCulture oCulture;
        private bool IsRunningWithMONO;
        private PictureBox picProductIcon = new PictureBox();
        private TextBox txtEndUser = new TextBox();
        private TextBox txtLicNo = new TextBox();
        private TextBox txtSupplier = new TextBox();
        private DateTimePicker dtExpiry = new DateTimePicker();
        private NumericUpDown txtWarning = new NumericUpDown();
        private TextBox txtCode = new TextBox();
        private Button cmdSave = new Button();

        public ctlSerialisationEditFenteno(csCulture culture, bool IsRunningWithMONO)
        {
            oCulture = culture;
            this.IsRunningWithMONO = IsRunningWithMONO;
            // The 48-pixel icon occupies y 8 to 56, so the rows start at y 64 below it.
            picProductIcon.SetBounds(8, 8, 48, 48);
            picProductIcon.SizeMode = PictureBoxSizeMode.StretchImage;
            Controls.Add(picProductIcon);
            // Each addRow advances y by 26, so the six rows sit at 64, 90, 116, 142, 168 and 194,
            // and y ends at 220, which puts the Save button at 228.
            int y = 64;
            addRow("@LICENSEE", txtEndUser, ref y);
            addRow("@LICENSEE_NO", txtLicNo, ref y);
            addRow("@SUPPLIER", txtSupplier, ref y);
            addRow("@EXPIRY_DATE", dtExpiry, ref y);
            // Raises the NumericUpDown default maximum of 100, so up to a year of warning days can
            // be entered.
            txtWarning.Maximum = 365;
            addRow("@EXPIRY_WARNING", txtWarning, ref y);
            addRow("@SERIAL_KEY", txtCode, ref y);
            // Under Mono the caption is fixed English text and is not passed through the culture.
            cmdSave.Text = IsRunningWithMONO ? "Save" : translate("@SAVE");
            cmdSave.SetBounds(229, y + 8, 75, 25);
            cmdSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Controls.Add(cmdSave);
            cmdSave.Click += new EventHandler(cmdSave_Click);
            Load += new EventHandler(ctlSerialisationEdit_Load);
            Dock = DockStyle.Fill;
        }

        private string translate(string key)
        {
            // With no culture the key itself, such as "@SAVE", is shown.
            return oCulture == null ? key : oCulture.TransMesPlus(key);
        }

        private void addRow(string caption, Control field, ref int y)
        {
            Label lbl = new Label();
            lbl.Text = translate(caption);
            lbl.SetBounds(8, y + 3, 100, 20);
            // Labels take x 8 to 108 and fields start at 112, 192 wide and stretching with the
            // control's width.
            field.SetBounds(112, y, 192, 20);
            field.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Controls.Add(lbl);
            Controls.Add(field);
            y += 26;
        }

        public override void setData(csDtoProductModuleItem module, Image im, csCulture culture)
        {
            this.module = module;
            oCulture = culture;
            // Copied into a new Bitmap so the picture box holds its own image, separate from the
            // caller's.
            picProductIcon.Image = new Bitmap(im);
        }

        public override void setData(csDtoProductModuleItem module, csCulture culture)
        {
            this.module = module;
            oCulture = culture;
            // Without an image the icon box is hidden, but the rows keep their place below it.
            picProductIcon.Visible = false;
        }

        public override csDtoProductModuleItem getData()
        {
            module.Licensee = txtEndUser.Text;
            module.LicenseeNo = txtLicNo.Text;
            module.SoftwareSupplier = txtSupplier.Text;
            module.ExpiryDate = dtExpiry.Value;
            // Convert.ToInt32 turns the spinner's decimal value into the integer day count.
            module.ExpiresSoonDays = Convert.ToInt32(txtWarning.Value);
            module.SerialKey = txtCode.Text;
            return module;
        }

        private void ctlSerialisationEdit_Load(object sender, EventArgs e)
        {
            // Fields are filled on Load rather than in setData, so setData must run before the
            // control is first shown.
            populateData();
        }

        protected override void populateData()
        {
            txtEndUser.Text = module.Licensee;
            txtLicNo.Text = module.LicenseeNo;
            txtSupplier.Text = module.SoftwareSupplier;
            try
            {
                // DateTimePicker throws for dates outside MinDate..MaxDate, such as
                // DateTime.MinValue, and such a date falls back to MinDate.
                dtExpiry.Value = module.ExpiryDate;
            }
            catch
            {
                dtExpiry.Value = dtExpiry.MinDate;
            }
            // Capped at the 365 maximum, so a stored 400 shows as 365.
            txtWarning.Value = Math.Min(txtWarning.Maximum, (Decimal)module.WarningNoOfDays);
            txtCode.Text = module.SerialKey;
        }

        private void cmdSave_Click(object sender, EventArgs e)
        {
            raiseSavedEvent();
        }
    }
}
