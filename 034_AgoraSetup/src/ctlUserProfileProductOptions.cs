using System;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Common.UI.Controls;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// Summary description for ctlUserProfileProductOptions.
    /// </summary>
    public partial class ctlUserProfileProductOptions : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// The profile supplies the culture used for menu captions; it must be non-null when the
        /// control is built.
        /// </summary>
        private UserProfile oUserProfile;
        private csCulture oCulture;
        private csDtoUserProfileProductOptionGroupsItem[] currentGroups;
        private csDtoUserProfileProductOptionsItem[] currentOptions;

        public ctlUserProfileProductOptions(UserProfile oUserProfile)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            this.oUserProfile = oUserProfile;
            this.oCulture = oUserProfile.oCulture;

            this.Load += new EventHandler(frmUserProfileProductOptions_Load);
            this.tvProductOptions.AfterCheck += new TreeViewEventHandler(tvProductOptions_AfterCheck);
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
                this.Load -= new EventHandler(frmUserProfileProductOptions_Load);
                this.tvProductOptions.AfterCheck -= new TreeViewEventHandler(tvProductOptions_AfterCheck);
                if(components != null) { components.Dispose(); }
            }
            base.Dispose(disposing);
        }

        // public interface
        public void setData(csDtoUserProfileProductOptionGroupsItem[] groups, csDtoUserProfileProductOptionsItem[] options)
        {
            // Arrays are held by reference, so edits made through the tree change the caller's
            // items directly; getData returns the same array.
            this.currentGroups = groups;
            this.currentOptions = options;
        }

        public csDtoUserProfileProductOptionsItem[] getData()
        {
            return(this.currentOptions);
        }

        // form support
        private void frmUserProfileProductOptions_Load(object sender, System.EventArgs e)
        {
            // Data must be set before the control loads, since the tree and menu are built only
            // here.
            dataPopulation(this.tvProductOptions);
            // Each load appends another pair of menu items to the same context menu.
            buildMenu(this.menuOptions);
        }

        private void buildMenu(ContextMenu m)
        {
            MenuItem mi;
            mi = new MenuItem(oCulture.TransMesPlus("@SELECT_ALL")); // select all
            mi.Click += new EventHandler(selectAll);
            m.MenuItems.Add(mi);
            mi = new MenuItem(oCulture.TransMesPlus("@SELECT_NONE")); // select none
            mi.Click += new EventHandler(selectNone);
            m.MenuItems.Add(mi);
        }

        /// <summary>
        /// Groups become top-level nodes first, in array order, so a group's index in currentGroups
        /// equals its node index in tv.Nodes. Options are attached afterwards using that index.
        /// </summary>
        private void dataPopulation(TreeView tv)
        {
            tv.Nodes.Clear(); // start it off
            // set up the tree view

            // do this because the tab control adjusts to the window size
            // therefore, this class will automatically adjust accordingly
            // such that this tree will fill the whole context of its parent
            // which is the dummy panel control
            tv.Dock = DockStyle.Fill;

            // this is to prevent a lot of screen ugliness
            // as items are added and organised
            tv.BeginUpdate();

            // this first only happens if we have options
            // with non-zero zero links
            // the groupings are there to sort out all the links and have a common
            // link for the same groups

            if (this.currentGroups != null)
            {
                int index;
                for(index = 0; index < currentGroups.Length; index++)
                {
                    // Group nodes carry the group item as their tag; AfterCheck and the menu
                    // handlers tell groups from options by the tag's type.
                    TreeNode tn = new TreeNode(currentGroups[index].Description);
                    tn.Tag = currentGroups[index];
                    tv.Nodes.Add(tn);
                }
            }

            if (this.currentOptions != null)
            {
                int index;

                // first produce a list of options within groups
                // there could potentially be no options in a group, this would be strange but
                // it is possible

                for(index = 0; index < currentOptions.Length; index++)
                {
                    TreeNode tn = new TreeNode(currentOptions[index].Description);
                    tn.Tag = currentOptions[index];
                    // Setting Checked here raises AfterCheck, which marks the option with
                    // StateUpdate even though the user changed nothing.
                    tn.Checked = currentOptions[index].State;
                    // A GroupID of zero or less means the option is ungrouped and sits at the top
                    // level.
                    if (currentOptions[index].GroupID > 0)
                    {
                        // need to position it in the appropriate parent
                        bool found = false;

                        if (currentGroups != null)
                        {
                            int gindex;
                            for(gindex = 0; gindex < currentGroups.Length; gindex++)
                            {
                                // Only the first group with a matching ID receives the option,
                                // because of the break below.
                                if (currentOptions[index].GroupID == currentGroups[gindex].ID)
                                {
                                    // their are as many groups as there are graphical nodes
                                    tv.Nodes[gindex].Nodes.Add(tn);
                                    found = true;
                                    break;
                                }
                            }
                        }

                        // if not found, just jam it in there
                        if (!found)
                        {
                            // An option whose GroupID matches no group still appears, but at the
                            // top level.
                            tv.Nodes.Add(tn);
                        }
                    }
                    else
                    {
                        tv.Nodes.Add(tn);
                    }
                }

              // Expanding is done only when options exist; groups alone stay collapsed.
              tv.ExpandAll();
            }

          tv.EndUpdate();
          tv.Update();
        }

        /// <summary>
        /// Fires for user clicks and for every programmatic Checked change, including those made
        /// while populating and by selectAllChildren.
        /// </summary>
        private void tvProductOptions_AfterCheck(object sender, System.Windows.Forms.TreeViewEventArgs e)
        {
            // A null tag would throw here, so every node must carry a tag.
            if (e.Node.Tag.GetType() != typeof(csDtoUserProfileProductOptionsItem))
            {
                // description usually, but might have other data associated with it
                // always for a group though

                // all the children need to be checked if the group is checked
                selectAllChildren(e.Node, e.Node.Checked);
            }
            else
            {
                // just change the actual checked/unchecked state
                csDtoUserProfileProductOptionsItem val =(csDtoUserProfileProductOptionsItem)e.Node.Tag;
                // StateUpdate records that the state was touched, separately from the state value
                // itself.
                val.StateUpdate = true;
                val.State = e.Node.Checked;
            }
        }

        // menu interface
        private void selectAll(object sender, EventArgs e)
        {
            int index;
            for(index = 0; index < tvProductOptions.Nodes.Count; index++)
            {
                // Group nodes pass the state to their children; top-level options left ungrouped
                // are set directly.
                if (tvProductOptions.Nodes[index].Tag.GetType() != typeof(csDtoUserProfileProductOptionsItem))
                {
                    TreeNode cur = tvProductOptions.Nodes[index];
                    cur.Checked = true;
                    if (cur.Nodes.Count > 0)
                    {
                        selectAllChildren(tvProductOptions.Nodes[index], true);
                    }
                }
                else
                {
                    csDtoUserProfileProductOptionsItem val =(csDtoUserProfileProductOptionsItem)tvProductOptions.Nodes[index].Tag;
                    tvProductOptions.Nodes[index].Checked = true;
                    val.StateUpdate = true;
                    val.State = true;
                }

            }
        }

        private void selectNone(object sender, EventArgs e)
        {
            int index;
            for(index = 0; index < tvProductOptions.Nodes.Count; index++)
            {
                if (tvProductOptions.Nodes[index].Tag.GetType() != typeof(csDtoUserProfileProductOptionsItem))
                {
                    TreeNode cur = tvProductOptions.Nodes[index];
                    cur.Checked = false;
                    if (cur.Nodes.Count > 0)
                    {
                        selectAllChildren(tvProductOptions.Nodes[index], false);
                    }
                }
                else
                {
                    csDtoUserProfileProductOptionsItem val =(csDtoUserProfileProductOptionsItem)tvProductOptions.Nodes[index].Tag;
                    tvProductOptions.Nodes[index].Checked = false;
                    val.StateUpdate = true;
                    val.State = false;
                }

            }
        }

        private void selectAllChildren(TreeNode node, bool check)
        {
            int index;
            tvProductOptions.BeginUpdate();
            for(index = 0; index < node.Nodes.Count; index++)
            {
                TreeNode cur = node.Nodes[index];
                // Children are cast directly to option items, so only option nodes may sit under a
                // group.
                csDtoUserProfileProductOptionsItem val =(csDtoUserProfileProductOptionsItem)cur.Tag;
                // Setting Checked raises AfterCheck for the child as well, which sets the same two
                // fields again.
                cur.Checked = check;
                val.StateUpdate = true;
                val.State = check;
                if (cur.Nodes.Count > 0)
                {
                    selectAllChildren(cur, check);
                }
            }
            tvProductOptions.EndUpdate();
        }
    }
}
