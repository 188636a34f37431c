/*
 * Shows imported users in a grid as a wizard page, so the operator can choose which users to
 * import and which profile each one receives. The constructor builds the grid and hooks its
 * events. On Load, initialiseGrid creates six columns at fixed positions, the import object loads
 * the users for its current product, and populateData fills one row per user. While the profile
 * combo is being edited, a selection handler writes the matching profile description into the next
 * column. getData later reads the ticks, profiles and descriptions back into the shared users
 * array by row index and hands that array to the import object.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
//agora 
using Agora.Engine;
using Agora.Gateway;
using Agora.Setup.UserWrapper;
using Agora.Common.UI.Controls;

namespace  Agora.Setup
{
    public class ctlUserImportWizardFinishEvo1 : System.Windows.Forms.UserControl
    {
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button cmdSelectNone;
        private System.Windows.Forms.Button cmdSelectAll;
        private System.Windows.Forms.Panel panel1;
        ContextMenu menuList;

        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Created in the constructor rather than in InitializeComponent, and docked inside panel1;
        /// initialiseGrid fixes the column positions it relies on.
        /// </summary>
        private Agora.Common.UI.Controls.CommonDataGridView agoraGridView;
        /// <summary>
        /// Editor of the profile combo cell being edited. It is set in EditingControlShowing and
        /// cleared in CellEndEdit, so its handler stays attached for one edit only.
        /// </summary>
        private DataGridViewComboBoxEditingControl dataGridViewComboBox;
        private void InitializeComponent()
        {
            this.menuList = new System.Windows.Forms.ContextMenu();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.cmdSelectAll = new System.Windows.Forms.Button();
            this.cmdSelectNone = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelButtons
            // 
            this.panelButtons.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.panelButtons.Controls.Add(this.cmdSelectAll);
            this.panelButtons.Controls.Add(this.cmdSelectNone);
            this.panelButtons.Location = new System.Drawing.Point(0, 251);
            this.panelButtons.Name = "panelButtons";
            this.panelButtons.Size = new System.Drawing.Size(198, 34);
            this.panelButtons.TabIndex = 1;
            // 
            // cmdSelectAll
            // 
            this.cmdSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmdSelectAll.Location = new System.Drawing.Point(7, 6);
            this.cmdSelectAll.Name = "cmdSelectAll";
            this.cmdSelectAll.Size = new System.Drawing.Size(87, 25);
            this.cmdSelectAll.TabIndex = 1;
            this.cmdSelectAll.Tag = "@SELECT_ALL&";
            this.cmdSelectAll.Text = "Select All";
            // 
            // cmdSelectNone
            // 
            this.cmdSelectNone.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmdSelectNone.Location = new System.Drawing.Point(104, 6);
            this.cmdSelectNone.Name = "cmdSelectNone";
            this.cmdSelectNone.Size = new System.Drawing.Size(87, 25);
            this.cmdSelectNone.TabIndex = 0;
            this.cmdSelectNone.Tag = "@DESELECT_ALL&";
            this.cmdSelectNone.Text = "Select None";
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Location = new System.Drawing.Point(3, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(300, 248);
            this.panel1.TabIndex = 2;
            // 
            // ctlUserImportWizardFinishEvo1
            // 
            this.AutoScroll = true;
            this.AutoScrollMinSize = new System.Drawing.Size(301, 239);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.panelButtons);
            this.Name = "ctlUserImportWizardFinishEvo1";
            this.Size = new System.Drawing.Size(306, 285);
            this.panelButtons.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Errors are reported through err rather than thrown. err is cleared first and is set to
        /// the exception message if any setup step fails, which leaves the control partly built.
        /// </summary>
        public ctlUserImportWizardFinishEvo1(UserImport oUserImport, ref string err)
        {
            err = "";
            try
            {
                InitializeComponent();
                this.Dock = System.Windows.Forms.DockStyle.Fill;
                this.agoraGridView = new Agora.Common.UI.Controls.CommonDataGridView();
                this.panel1.Controls.Add(this.agoraGridView);
                this.agoraGridView.Dock = System.Windows.Forms.DockStyle.Fill;
                // oUserImport and oCulture are needed by every later step, starting with the Load
                // handler.
                this.oUserImport = oUserImport;
                this.oCulture = oUserImport.oCulture;
                this.Load += new System.EventHandler(this.ctlUserImportWizardFinishEvo1_Load);
                this.cmdSelectAll.Click+=new EventHandler(cmdSelectAll_Click);
                this.cmdSelectNone.Click += new EventHandler(cmdSelectNone_Click);
                this.agoraGridView.EditingControlShowing += new DataGridViewEditingControlShowingEventHandler(agoraGridView_EditingControlShowing);
                this.agoraGridView.CellEndEdit += new DataGridViewCellEventHandler(agoraGridView_CellEndEdit);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Detaches the handlers added in the constructor and disposes the grid, which was never
        /// added to the components container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.Load -= new System.EventHandler(this.ctlUserImportWizardFinishEvo1_Load);
                this.cmdSelectAll.Click -= new EventHandler(cmdSelectAll_Click);
                this.cmdSelectNone.Click -= new EventHandler(cmdSelectNone_Click);
                if (components != null)
                {
                    components.Dispose();
                }
                if (this.agoraGridView != null)
                {
                    this.agoraGridView.EditingControlShowing -= new DataGridViewEditingControlShowingEventHandler(agoraGridView_EditingControlShowing);
                    this.agoraGridView.CellEndEdit -= new DataGridViewCellEventHandler(agoraGridView_CellEndEdit);
                    this.agoraGridView.Dispose();
                }
                
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Only the profile column, which initialiseGrid names ComboBox, gets the selection
        /// handler; combo editors in other columns are left alone.
        /// </summary>
        void agoraGridView_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            //e.Control 是  DataGridViewDataGridViewComboBoxEditingControl 
            // 我们要获取它，在一个公共属性中
            if (e.Control is DataGridViewComboBoxEditingControl)
            {
                //export the datadrigview fro mthe sender
                DataGridView dgv = (DataGridView)sender;
                if (dgv.CurrentCell.OwningColumn.Name == "ComboBox")
                {
                    dataGridViewComboBox = (DataGridViewComboBoxEditingControl)e.Control;
                    // Add the event handler. 
                    dataGridViewComboBox.SelectedIndexChanged += new EventHandler(dataGridViewComboBox_SelectedIndexChanged);
                }
            }
        }

        /// <summary>
        /// The grid can reuse the same editing control, so leaving the handler attached would add
        /// another copy each time the combo is edited again.
        /// </summary>
        void agoraGridView_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // Remove the event handler.
            if (dataGridViewComboBox != null)
            {
                dataGridViewComboBox.SelectedIndexChanged -=
                    new EventHandler(dataGridViewComboBox_SelectedIndexChanged);
                dataGridViewComboBox = null;
            }
        }
        /// <summary>
        /// Fills the profile description column for the current row from the chosen profile. A
        /// profile string may carry its description after a '{{' marker. For an entry such as
        /// ADMIN{{Administrators, choosing ADMIN finds that entry, and Administrators is written to
        /// column 4. Without a marker, the description comes from getProfileItem instead.
        /// </summary>
        void dataGridViewComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            string desc = "";
            string val = "";
            int pos = 0;
            DataGridViewComboBoxEditingControl cb = (DataGridViewComboBoxEditingControl)sender;

            desc = (string)cb.SelectedItem;

            System.Collections.Specialized.StringCollection profiles = oUserImport.getUserProfileStringCollection();

            for (int i = 0; i < profiles.Count; i++)
            {
                // Matches by substring, and the first entry that contains the selected text wins.
                pos = profiles[i].IndexOf(desc);
                if (pos > -1)
                {
                    // Moving the current cell to column 4 of the same row lets the value be
                    // written through CurrentCell.
                    this.agoraGridView.CurrentCell = this.agoraGridView[4, this.agoraGridView.CurrentRow.Index];
                    pos = profiles[i].IndexOf("{{");
                    if (pos == -1)
                    {
                        csDtoUserProfileItem profileItem = oUserImport.getProfileItem(desc, ref val);
                        this.agoraGridView.CurrentCell.Value = profileItem.Description;
                        return;
                    }
                    else
                    {
                        // Adding 2 skips the two marker characters.
                        this.agoraGridView.CurrentCell.Value = (profiles[i].Substring(pos + 2));
                        return;
                    }
                }
            }
        }
        /// <summary>
        /// Hides the control while it builds the columns, loads the import data for the current
        /// product and fills the rows; a failure at any step is shown in a message box.
        /// </summary>
        private void ctlUserImportWizardFinishEvo1_Load(object sender, EventArgs e)
        {
            string err="";
            try
            {
                System.Windows.Forms.Cursor myCursor = Cursor.Current;
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                this.Visible = false;
                initialiseGrid();

                //load the import file
                oUserImport.loadImportedUsers(oUserImport.currentProduct, ref err);
                // loadImportedUsers reports failure through err. Turning it into an exception
                // skips populateData and lets the catch below show the message.
                if (err != "")
                {
                    throw (new Exception(err));
                }

                populateData();
                this.Visible = true; 
                Cursor.Current = myCursor;

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message , "Error");
            }
        }
        /// <summary>
        /// Copies the grid back into the users array by row index: the checkbox, profile code and
        /// profile description of row i go to users[i]. The whole array is then handed to
        /// setSelectedImportedUsers. The bound on users.Length keeps any extra grid row from
        /// indexing past the array.
        /// </summary>
        public void getData()
        {
            //get the selected state of the checkboxes
            DataGridViewCheckBoxCell chkSelectedCell=null ;
            for (int i = 0; i < this.agoraGridView.Rows.Count && i < users.Length; i++)
            {
                this.agoraGridView.CurrentCell = this.agoraGridView[0, i];
                chkSelectedCell = (DataGridViewCheckBoxCell)this.agoraGridView.CurrentCell;
                users[i].IsSelected = (bool)chkSelectedCell.Value;

                //get the Profile
                this.agoraGridView.CurrentCell = this.agoraGridView[3, i];
                users[i].UserProfile = (string)this.agoraGridView.CurrentCell.Value;

                //get the Profile Description
                this.agoraGridView.CurrentCell = this.agoraGridView[4, i];
                users[i].UserProfileDesc = (string)this.agoraGridView.CurrentCell.Value;
            }

            //invoke the setter method on the import class
            oUserImport.setSelectedImportedUsers(users);

        }
        /// <summary>
        /// Adds Select All and Select None items with translated captions, wired to the same
        /// handlers as the buttons.
        /// </summary>
        private void buildMenu(ContextMenu m)
        {
            MenuItem item = new MenuItem(oCulture.TransMesPlus("@SELECT_ALL"));
            item.Click += new EventHandler(cmdSelectAll_Click);
            m.MenuItems.Add(item);
            item = new MenuItem(oCulture.TransMesPlus("@SELECT_NONE"));
            item.Click +=new EventHandler (cmdSelectNone_Click);
            m.MenuItems.Add(item);
        }
        /// <summary>
        /// Every other method relies on these column positions by index: 0 selection checkbox, 1
        /// user name, 2 user description, 3 profile combo, 4 profile description, 5 remote group.
        /// </summary>
        private void initialiseGrid()
        {
            //add the raw selection checkbox column
            DataGridViewCheckBoxColumn dgcol = new DataGridViewCheckBoxColumn();
            this.agoraGridView.Columns.Add(dgcol);

            //add two text columns, username and description
            this.agoraGridView.Columns.Add("UserName", oCulture.TransMesPlus("@USER_NAME"));
            this.agoraGridView.Columns.Add("DescriptionU" , oCulture.TransMesPlus("@DESCRIPTION"));
            
            //add a combobox for profiling
            DataGridViewComboBoxColumn dgcombocol = new DataGridViewComboBoxColumn();
            this.agoraGridView.Columns.Add(dgcombocol);

            this.agoraGridView.Columns.Add("DescriptionP", oCulture.TransMesPlus("@DESCRIPTION"));
            this.agoraGridView.Columns.Add("RemoteUser", oCulture.TransMesPlus("@USER_REMOTE_S"));
            
            this.agoraGridView.Columns[0].HeaderText = "";
            this.agoraGridView.Columns[3].HeaderText = oCulture.TransMesPlus("@USER_PROFILE");
            // The editing handler recognises the profile combo by this name.
            this.agoraGridView.Columns[3].Name = "ComboBox";


            //make them fit the size, there aren't really many
            this.agoraGridView.Columns[0].Width = 30;
            this.agoraGridView.Columns[1].Width = 100;
            this.agoraGridView.Columns[2].Width = 100;
            this.agoraGridView.Columns[3].Width = 100;
            this.agoraGridView.Columns[4].Width = 100;
            this.agoraGridView.Columns[5].Width = 100;

            //we don't want editing on the name and description columns
            this.agoraGridView.Columns[1].ReadOnly = true;
            this.agoraGridView.Columns[2].ReadOnly = true;
            // Column 4 is filled only by code, from the profile selection.
            this.agoraGridView.Columns[4].ReadOnly = true;

            this.agoraGridView.RowHeadersVisible = false;

            
        }
        /// <summary>
        /// Adds one item per profile string and keeps only the text before a '{{' marker, so
        /// ADMIN{{Administrators appears as ADMIN.
        /// </summary>
        private void initialiseProfileCombo(DataGridViewComboBoxCell ComboCell)
        {
            int pos = 0;

            //load the column with profiles
            System.Collections.Specialized.StringCollection profiles = oUserImport.getUserProfileStringCollection();

            for (int i = 0; i < profiles.Count; i++)
            {
                pos = profiles[i].IndexOf("{{");
                if (pos == -1)
                {
                    ComboCell.Items.Add(profiles[i]);
                }
                else
                {
                    ComboCell.Items.Add(profiles[i].Substring(0 , pos));
                }
            }
        }
        /// <summary>
        /// Fills one row per imported user, and hides the profile columns and the remote column
        /// when the import does not supply that data.
        /// </summary>
        private void populateData()
        {
            string err="";
            DataGridViewComboBoxCell cbCell = null ;
            DataGridViewCheckBoxCell chkSelectedCell = null ;

            //get the collection of users
            users = oUserImport.getUserList(ref err);
            // With no users, nothing is filled, and the loop in getData then runs no times.
            if (users.Length < 1)
            {
                return;
            }

            //how meny rows do we need?
            rowCount = users.Length - 1;
            if (users.Length > 1)
            {
                this.agoraGridView.Rows.Add(users.Length -1);
            }
            if (!oUserImport.getProfiles)
            {
                //hide combo column
                this.agoraGridView.Columns[3].Visible = false;
                //hide description column
                this.agoraGridView.Columns[4].Visible = false;
            }
            if (!oUserImport.getRemote)
            {
                //hide remote column
                this.agoraGridView.Columns[5].Visible = false;
            }

            //view it 
            for (int i = 0; i < users.Length; i++)
            {
                //disable if they are not enabled
                this.agoraGridView.Rows[i].ReadOnly = !users[i].IsEnabled;
                if (this.agoraGridView.Rows[i].ReadOnly)
                {
                    //change the colour to indicate the item is unavailable
                    DataGridViewRow row = this.agoraGridView.Rows[i];
                    for (int j = 0; j < row.Cells.Count; j++)
                    {
                        row.Cells[j].Style.BackColor = Color.Gray;
                    }

                }

                //first column
                this.agoraGridView.CurrentCell = this.agoraGridView[0, i];
                chkSelectedCell = (DataGridViewCheckBoxCell)this.agoraGridView.CurrentCell;
                chkSelectedCell.Value = users[i].IsSelected;
                if (this.agoraGridView.Rows[i].ReadOnly)
                {
                    chkSelectedCell.FlatStyle = FlatStyle.Flat;
                }

                ////second column
                this.agoraGridView.CurrentCell = this.agoraGridView[1, i];
                this.agoraGridView.CurrentCell.Value = users[i].UserCode;

                //third column , userdesc
                this.agoraGridView.CurrentCell = this.agoraGridView[2, i];
                this.agoraGridView.CurrentCell.Value = users[i].UserDesc;

                //fourth column
                this.agoraGridView.CurrentCell = this.agoraGridView[3, i];
                cbCell = (DataGridViewComboBoxCell)this.agoraGridView.CurrentCell;
                initialiseProfileCombo(cbCell);
                //select the machted profiles

                if (!oUserImport.getProfiles)
                {
                    //select the defaultpatern
                    this.agoraGridView.CurrentCell = this.agoraGridView[3, i];
                    this.agoraGridView.CurrentCell.Value = oUserImport.defaultProfile;
                }
                else
                {
                    this.agoraGridView.CurrentCell = this.agoraGridView[3, i];
                    this.agoraGridView.CurrentCell.Value = users[i].UserProfile;

                    //fifth column
                    this.agoraGridView.CurrentCell = this.agoraGridView[4, i];
                    this.agoraGridView.CurrentCell.Value = users[i].UserProfileDesc;
                }

                if (oUserImport.getRemote)
                {
                    this.agoraGridView.CurrentCell = this.agoraGridView[5, i];
                    this.agoraGridView.CurrentCell.Value = users[i].RemoteGroup;
                }
            }
        }
        /// <summary>
        /// Ticks the checkbox of every row except read-only ones, so disabled users keep their
        /// loaded state.
        /// </summary>
        private void cmdSelectAll_Click(object sender, EventArgs e)
        {
            DataGridViewCheckBoxCell chk = null;
            for (int i = 0; i < this.agoraGridView.Rows.Count; i++)
            {
                //skip entries that are disabled
                if (this.agoraGridView.Rows[i].ReadOnly)
                {
                    continue;
                }
                this.agoraGridView.CurrentCell = this.agoraGridView[0, i];
                chk = (DataGridViewCheckBoxCell)this.agoraGridView.CurrentCell;
                chk.Value = true;
            }
        }
        /// <summary>
        /// Clears the checkboxes in the same way and again leaves read-only rows untouched.
        /// </summary>
        private void cmdSelectNone_Click(object sender, EventArgs e)
        {
            DataGridViewCheckBoxCell chk = null;
            for (int i = 0; i < this.agoraGridView.Rows.Count; i++)
            {
                //skip entries that are disabled
                if (this.agoraGridView.Rows[i].ReadOnly)
                {
                    continue;
                }
                this.agoraGridView.CurrentCell = this.agoraGridView[0, i];
                chk = (DataGridViewCheckBoxCell)this.agoraGridView.CurrentCell;
                chk.Value = false;
            }
        }
        /// <summary>
        /// Import session passed to the constructor; it supplies users, profiles and display flags,
        /// and receives the result of getData.
        /// </summary>
        UserImport oUserImport;
        csCulture oCulture;
        /// <summary>
        /// Users in grid order: users[i] is shown in row i and is updated from that row by getData.
        /// </summary>
        UserImportItem[] users;
        int rowCount;

    }
}  
