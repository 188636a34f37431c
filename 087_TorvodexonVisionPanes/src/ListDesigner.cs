/*
 * Declares the event handlers and arguments the list designers use, along with the designers
 * themselves. ListDesignerContainer holds one list at a time: SelectList first lets go of the
 * current list through DeselectList, which saves, asks or refreshes depending on Modified,
 * discardChanges and AutoSave, and only then takes the new list and raises ListChanged.
 * MarkModified flags the list and raises ListChanged. SaveList and the deselection path write the
 * list through Save, which calls its Update, clears Modified and raises ListSaved.
 * RequestCustomData lets a NeedCustomData handler supply member names for a cube. The dialog forms
 * show the list's name between OK and Cancel buttons.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvodex.Common.Controls;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.Controls.DesignerCommon
{
    public delegate void ListEventHandler(object sender, Torvodex.List.Designers.ListEventArgs args);

    public delegate void CustomDataEventHandler(object sender, CustomDataEventArgs args);

    /// <summary>The designer asks which members of the cube the open report depends on.</summary>
    public class CustomDataEventArgs : EventArgs
    {
        public CustomDataEventArgs(string aliasName, string cubeName)
        {
            AliasName = aliasName;
            CubeName = cubeName;
        }

        public string AliasName { get; private set; }
        public string CubeName { get; private set; }
        /// <summary>
        /// Left null unless a NeedCustomData handler fills it; RequestCustomData returns it as it
        /// is.
        /// </summary>
        public List<string> Members { get; set; }
    }
}

namespace Torvodex.List.Designers
{
    public class ListEventArgs : EventArgs
    {
        public ListEventArgs(IList list)
        {
            Object = list;
        }

        public IList Object { get; private set; }
    }

    /// <summary>The designer can't show the object it was given.</summary>
    public class InvalidListDesignerException : Exception
    {
        public InvalidListDesignerException(string message)
            : base(message)
        {
        }
    }

    /// <summary>
    /// The docked list designer: it edits one list at a time. Letting go of a changed list saves
    /// it where AutoSave is on, else asks; SaveList writes it and tells ListSaved.
    /// </summary>
    public class ListDesignerContainer : UserControl
    {
        private readonly IApplicationConnection connection;
        private readonly Label title;
        private IList list;

        public ListDesignerContainer(IApplicationConnection connection)
        {
            this.connection = connection;
            title = new Label();
            title.Dock = DockStyle.Top;
            Controls.Add(title);
            // Hidden until the host shows it.
            Visible = false;
        }

        public event Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler ListChanged;
        public event Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler ListSaved;
        public event Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler PreviewList;
        public event Torvodex.Reporting.Controls.DesignerCommon.CustomDataEventHandler NeedCustomData;

        public IList List { get { return list; } }
        public bool AutoSave { get; set; }
        public bool Modified { get; private set; }

        private IApplicationMessages Messages
        {
            // The connection's parent must be the application context; the cast throws otherwise.
            get { return ((IApplicationContext)connection.Parent).Messages; }
        }

        /// <summary>Shows the list after the current one was let go; false where it keeps the current one.</summary>
        public bool SelectList(IList newList, bool activate)
        {
            // Reselecting the current list, including null while none is selected, succeeds
            // without touching it or raising ListChanged.
            if (Object.ReferenceEquals(newList, list))
            {
                return true;
            }
            // The current list is let go first; if the user cancels or its save fails, the old
            // list stays and false is returned.
            if (!DeselectList(false))
            {
                return false;
            }
            list = newList;
            title.Text = newList == null ? string.Empty : newList.UniqueName;
            // Raised for the new list even when it is null.
            OnListChanged();
            return true;
        }

        /// <summary>Lets go of the list: changes are dropped with discardChanges, else saved (AutoSave) or asked for.</summary>
        public bool DeselectList(bool discardChanges)
        {
            if (list == null)
            {
                return true;
            }
            // Three cases: changes to keep are saved or asked about, changes to drop make the list
            // Refresh, and an unmodified list is simply released.
            if (Modified && !discardChanges)
            {
                if (!AutoSave)
                {
                    QuestionResult answer = Messages.Question(QuestionButtons.YesNoCancel, "Save the changes of the list '{0}'?", list.UniqueName);
                    if (answer == QuestionResult.Cancel)
                    {
                        return false;
                    }
                    // No releases the list with its changes unsaved; Yes releases it only when
                    // Save succeeds.
                    if (answer == QuestionResult.Yes && !Save())
                    {
                        return false;
                    }
                }
                else if (!Save())
                {
                    return false;
                }
            }
            else if (Modified)
            {
                list.Refresh();
            }
            // Reached on every path that lets the list go, so Modified and the title never outlive
            // the list.
            Modified = false;
            list = null;
            title.Text = string.Empty;
            return true;
        }

        /// <summary>Saves the changed list, asking first unless AutoSave is on.</summary>
        public void SaveList()
        {
            if (list == null || !Modified)
            {
                return;
            }
            // Unlike DeselectList this asks Yes/No without Cancel, and a No leaves the list
            // modified.
            if (!AutoSave && Messages.Question(QuestionButtons.YesNo, "Save the changes of the list '{0}'?", list.UniqueName) != QuestionResult.Yes)
            {
                return;
            }
            Save();
        }

        /// <summary>The user changed the list's definition in the designer.</summary>
        public void MarkModified()
        {
            // Ignored with no list, so Modified never becomes true without a list.
            if (list != null)
            {
                Modified = true;
                OnListChanged();
            }
        }

        public void RequestPreview()
        {
            // Raised only when there is both a list and a handler.
            if (list != null && PreviewList != null)
            {
                PreviewList(this, new ListEventArgs(list));
            }
        }

        public List<string> RequestCustomData(string aliasName, string cubeName)
        {
            Torvodex.Reporting.Controls.DesignerCommon.CustomDataEventArgs args = new Torvodex.Reporting.Controls.DesignerCommon.CustomDataEventArgs(aliasName, cubeName);
            if (NeedCustomData != null)
            {
                NeedCustomData(this, args);
            }
            // With no handler, or one that leaves Members unset, the result is null.
            return args.Members;
        }

        private bool Save()
        {
            // Called only with a list selected; a failing Update shows an error and leaves
            // Modified set, so the changes can be saved later.
            if (!list.Update())
            {
                Messages.Error(String.Format("The list '{0}' could not be saved.", list.UniqueName));
                return false;
            }
            Modified = false;
            if (ListSaved != null)
            {
                ListSaved(this, new ListEventArgs(list));
            }
            return true;
        }

        private void OnListChanged()
        {
            if (ListChanged != null)
            {
                ListChanged(this, new ListEventArgs(list));
            }
        }
    }

    /// <summary>
    /// The dialog designers of the list kinds the docked designer doesn't edit (client,
    /// relational and data-link lists): the list's definition in a dialog; OK keeps it.
    /// </summary>
    public class ListDesignerForm : Form
    {
        private readonly Label listName;

        public ListDesignerForm()
        {
            Text = "List designer";
            StartPosition = FormStartPosition.CenterParent;
            listName = new Label();
            listName.Dock = DockStyle.Top;
            Button ok = new Button();
            ok.Text = "OK";
            ok.DialogResult = DialogResult.OK;
            ok.Dock = DockStyle.Bottom;
            Button cancel = new Button();
            cancel.Text = "Cancel";
            cancel.DialogResult = DialogResult.Cancel;
            cancel.Dock = DockStyle.Bottom;
            // Docking runs from the last added control, so Cancel takes the bottom edge with OK
            // above it, and the name label sits on top.
            Controls.Add(listName);
            Controls.Add(ok);
            Controls.Add(cancel);
            // Enter presses OK and Escape presses Cancel; each button's DialogResult closes the
            // dialog with that result.
            AcceptButton = ok;
            CancelButton = cancel;
        }

        protected void ShowList(IList list)
        {
            // A null list shows an empty name.
            listName.Text = list == null ? string.Empty : list.UniqueName;
        }
    }

    public class ClientListDesignerForm : ListDesignerForm
    {
        private readonly IntPtr nativeListManager;

        public ClientListDesignerForm(IApplicationConnection connection, IApplicationContext context, IntPtr nativeListManager)
        {
            this.nativeListManager = nativeListManager;
        }

        public IList List { get; set; }

        public void Reload()
        {
            // Shows the name of the list currently in List, so it is called after List is set.
            ShowList(List);
        }
    }

    public class RelationalListDesignerForm : ListDesignerForm
    {
        private IntPtr nativeListManager;

        public RelationalListDesignerForm(IApplicationConnection connection, IApplicationContext context)
        {
        }

        public IRelationalList List { get; set; }

        /// <summary>
        /// The native list manager is given here instead of in the constructor.
        /// </summary>
        public void Initialize(IntPtr nativeListManager)
        {
            this.nativeListManager = nativeListManager;
        }

        public void Reload()
        {
            ShowList(List);
        }
    }

    public class DatalinkListDesignerForm : ListDesignerForm
    {
        private DatalinkListDesignerForm(IDataLinkList list)
        {
            ShowList(list);
        }

        /// <summary>The designer of the data-link list; null for no list.</summary>
        public static DatalinkListDesignerForm CreateDatalinkListDesignerForm(IApplicationConnection connection, IDataLinkList list)
        {
            // The private constructor makes this the only way to create the form, and a null list
            // yields no form, so callers check for null.
            return list == null ? null : new DatalinkListDesignerForm(list);
        }
    }
}
