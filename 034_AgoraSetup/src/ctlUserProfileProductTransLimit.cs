/*
 * Edits a user profile's transaction limits in a single-column grid that fills its tab. The host
 * passes an int array through setData before the control loads. The Load handler builds the grid
 * from that array, and edits in the two visible rows are written straight back into it; getData
 * returns the same array. CellValidating rejects text that is not a whole number from 0 to
 * int.MaxValue before CellValueChanged converts it. The init flag keeps the first filling of the
 * cells from writing back.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Common.UI.Controls;
using Agora.Gateway;

namespace Agora.Setup
{
    /// <summary>
    /// Summary description for ctlUserProfileProductTransLimit.
    /// </summary>
    public partial class ctlUserProfileProductTransLimit : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Created in code rather than in the designer file, so it is added, docked and wired up in
        /// the constructor, and checked for null before its handlers are removed in Dispose.
        /// </summary>
        private CommonDataGridView agoraGridView;
        /// <summary>
        /// Must hold at least six values, one per grid row, so that slot i is shown in row i. The
        /// caller's array itself is stored, not a copy.
        /// </summary>
        int[] transLimits;
        UserProfile oUserProfile;
        /// <summary>
        /// True only while populateCheckedList fills the cells, so that CellValueChanged ignores
        /// those changes made in code.
        /// </summary>
        bool init;

        public ctlUserProfileProductTransLimit(UserProfile oUserProfile)
        {
            this.oUserProfile = oUserProfile;

            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            agoraGridView = new CommonDataGridView();
            this.Controls.Add(agoraGridView);
            this.agoraGridView.Dock = DockStyle.Fill;

            this.Load += new EventHandler(ctlUserProfileProductTransLimit_Load);
            this.agoraGridView.CellValidating += new DataGridViewCellValidatingEventHandler(this.agoraGridView_CellValidating);
            this.agoraGridView.CellValueChanged += new DataGridViewCellEventHandler(this.agoraGridView_CellValueChanged);
            // Fill the entire context. Tabcontrol
            this.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.Load -= new EventHandler(ctlUserProfileProductTransLimit_Load);
                if (agoraGridView != null)
                {
                    this.agoraGridView.CellValidating -= new DataGridViewCellValidatingEventHandler(this.agoraGridView_CellValidating);
                    this.agoraGridView.CellValueChanged -= new DataGridViewCellEventHandler(this.agoraGridView_CellValueChanged);
                }
                if(components != null) { components.Dispose(); }
            }
            base.Dispose(disposing);
        }

        // host interface
        private void ctlUserProfileProductTransLimit_Load(object sender, System.EventArgs e)
        {
            this.populateCheckedList();
        }

        public void setData(int[] vals)
        {
            this.transLimits = vals;
        }

        public int[] getData()
        {
            return(this.transLimits);
        }

        // form support
        private void populateCheckedList()
        {
            init = true; // hack

            // new column for the values
            DataGridViewTextBoxColumn colValue = new DataGridViewTextBoxColumn();
            // Ten characters are enough for int.MaxValue, 2147483647, which has ten digits.
            colValue.MaxInputLength = 10;
            colValue.Name = "TransLimit";
            colValue.HeaderText = oUserProfile.oCulture.TransMesPlus("@TRANS_LIMIT3");

            colValue.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            colValue.SortMode = DataGridViewColumnSortMode.NotSortable;
            colValue.Width = 200;


            agoraGridView.Columns.Add(colValue);

            // set up grid properties
            agoraGridView.AllowUserToAddRows = false;
            agoraGridView.RowHeadersVisible = true;
            // There is one row per array slot. Rows 1 and 3 get header labels, stay editable and
            // stay visible; rows 0, 2, 4 and 5 are made read-only and hidden below but still keep
            // their values.
            agoraGridView.RowCount = 6;
            agoraGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;

            agoraGridView.TopLeftHeaderCell.Value = oUserProfile.oCulture.TransMesPlus("@APPLICAT_PROG");
            agoraGridView.TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            agoraGridView.Rows[1].HeaderCell.Value = oUserProfile.oCulture.TransMesPlus("@GENERAL");
            agoraGridView.Rows[3].HeaderCell.Value = oUserProfile.oCulture.TransMesPlus("@CUBE");

            // Cells are filled from slots 0 to 5, so a shorter array throws here when the control
            // loads.
            agoraGridView[0,0].Value = Convert.ToString(this.transLimits[0]);
            agoraGridView[0,0].ReadOnly = true;

            agoraGridView[0,1].Value = Convert.ToString(this.transLimits[1]);
            agoraGridView[0,2].Value = Convert.ToString(this.transLimits[2]);
            agoraGridView[0,2].ReadOnly = true;

            agoraGridView[0,3].Value = Convert.ToString(this.transLimits[3]);

            agoraGridView[0,4].Value = Convert.ToString(this.transLimits[4]);
            agoraGridView[0,4].ReadOnly = true;

            agoraGridView[0,5].Value = Convert.ToString(this.transLimits[5]);
            agoraGridView[0,5].ReadOnly = true;

            // hide invalid rows, should not have been there in the first place.
            agoraGridView.Rows[0].Visible = false;
            agoraGridView.Rows[2].Visible = false;
            agoraGridView.Rows[4].Visible = false;
            agoraGridView.Rows[5].Visible = false;
            // Cleared only after every cell is set; from here on, user edits reach
            // CellValueChanged and update the array.
            init = false;
        }

        // validation
        private void agoraGridView_CellValueChanged(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            if(!init)
            {    
                // Only the single value column maps to the array.
                if(e.ColumnIndex==0)
                {
                    string val;
                    val = (agoraGridView[e.ColumnIndex, e.RowIndex].Value).ToString();
                    // Row index maps straight to the array slot, e.g. editing the visible row 3
                    // updates transLimits[3]. Validation rejects values above int range, so the
                    // conversion here does not overflow.
                    this.transLimits[e.RowIndex] = Convert.ToInt32(val);
                }
            }
        }

        private void agoraGridView_CellValidating(object sender, System.Windows.Forms.DataGridViewCellValidatingEventArgs e)
        {
            // the last line of a data grid view is actually a blank row for adding
            // so don't validate it
            if (this.agoraGridView.Rows[e.RowIndex].IsNewRow) { return; }

            long pval;
            // Parsing as long lets values above the int range parse, and the range test then
            // catches them. For example, 3000000000 parses but exceeds 2147483647 and is rejected,
            // as are -5 and any text that is not a number.
            if (!long.TryParse(e.FormattedValue.ToString(), out pval) || pval < 0 || pval > int.MaxValue)
            {
                // Cancelling keeps the focus in the cell until a valid value is entered, so
                // CellValueChanged only receives text that Convert.ToInt32 accepts.
                e.Cancel = true;
                MessageBox.Show(oUserProfile.oCulture.TransMesPlus("@INVALID_GEN2 +@BANK_TRANS_LMT"));
            }
        }
    }
}
