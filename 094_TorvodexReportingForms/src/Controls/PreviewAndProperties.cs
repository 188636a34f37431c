/*
 * Holds three pieces of UI. PropertyChangedEventArgs carries the name and new value of a changed
 * property. ElementPreview shows members for exactly one source: a list, a hierarchy or a level.
 * Each source setter clears the other two and empties the shown members, and only a list is ever
 * read, when Calculate is called. PropertiesPane wraps a PropertyGrid around the selected object
 * and re-raises each grid edit as PropertyChanged, carrying the changed item's label and new
 * value.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.ObjectProperties.Common
{
    /// <summary>A property of the object shown in a properties pane was changed.</summary>
    public class PropertyChangedEventArgs : EventArgs
    {
        public PropertyChangedEventArgs(string property, object value)
        {
            Property = property;
            Value = value;
        }

        public string Property { get; private set; }
        public object Value { get; private set; }
    }
}

namespace Torvodex.Reporting.Controls
{
    /// <summary>
    /// Shows the members of a list (calculated), hierarchy or level: Calculate reads the list's
    /// members through the list's data reader.
    /// </summary>
    public class ElementPreview : MemberBrowserBase
    {
        /// <summary>
        /// Used only to report read errors in Calculate.
        /// </summary>
        private readonly IApplicationContext context;
        private readonly ListBox members;
        /// <summary>
        /// At most one of list, hierarchy and level is non-null at a time, because each property
        /// setter resets the other two fields to null.
        /// </summary>
        private IList list;
        private Torvodex.Olap.ObjectModel.IHierarchyBase hierarchy;
        private ILevel level;

        /// <summary>
        /// Members is the default until AllowColumnsState replaces it.
        /// </summary>
        private TypesOfView allowedColumns = TypesOfView.Members;
        private string registryName;

        /// <summary>The column view the preview may switch to.</summary>
        public TypesOfView AllowedColumns
        {
            get { return allowedColumns; }
        }

        public string ColumnsRegistryName
        {
            get { return registryName; }
        }

        /// <summary>The preview keeps its column settings under a registry entry of that name.</summary>
        public void ActivateColumnsRegistrySettings(string name)
        {
            registryName = name;
        }

        public void AllowColumnsState(TypesOfView views)
        {
            allowedColumns = views;
        }

        public ElementPreview(IApplicationContext context)
        {
            this.context = context;
            members = new ListBox();
            members.Dock = DockStyle.Fill;
            members.SelectionMode = SelectionMode.MultiExtended;
            Controls.Add(members);
            AutoCalculate = true;
        }

        public IApplicationConnection ApplicationConnection { get; set; }
        public bool Recalculable { get; set; }
        public bool AutoCalculate { get; set; }
        public bool DeletingElements { get; private set; }

        public IEnumerable<string> Members
        {
            get
            {
                // Enumerated lazily, so the caller gets the captions shown at the time it
                // iterates, in display order, as strings.
                foreach (object item in members.Items)
                {
                    yield return item.ToString();
                }
            }
        }

        public IList List
        {
            get { return list; }
            set
            {
                list = value;
                hierarchy = null;
                level = null;
                // Clearing here means a new source never shows the old source's members; they
                // appear again only after the next Calculate.
                members.Items.Clear();
            }
        }

        public Torvodex.Olap.ObjectModel.IHierarchyBase Hierarchy
        {
            get { return hierarchy; }
            set
            {
                list = null;
                level = null;
                hierarchy = value;
                members.Items.Clear();
            }
        }

        public ILevel Level
        {
            get { return level; }
            set
            {
                list = null;
                hierarchy = null;
                level = value;
                members.Items.Clear();
            }
        }

        /// <summary>Whether the members shown are being deleted with the object (no recalculation then).</summary>
        public void SetElementBrowserDeleting(bool deleting)
        {
            DeletingElements = deleting;
        }

        /// <summary>Reads the members of the list; errors go to the application's messages.</summary>
        public void Calculate()
        {
            // Cleared first, so with no list (hierarchy or level set, or nothing set) the box ends
            // up empty rather than stale.
            members.Items.Clear();
            if (list == null)
            {
                return;
            }
            try
            {
                // The using block disposes the reader even when Read throws; the null check in the
                // loop treats a null reader as a list with no members.
                using (IListDataReader reader = list.Calculate(true))
                {
                    while (reader != null && reader.Read())
                    {
                        // Only the caption is kept, so Members and CopySelection return captions,
                        // not the member objects.
                        members.Items.Add(reader.Current.Caption);
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure is reported and swallowed, so the caller gets no exception. Captions
                // read before the failure stay in the box.
                context.Messages.Error(e);
            }
        }

        public bool CanCopySelection()
        {
            return members.SelectedItems.Count > 0;
        }

        /// <summary>
        /// Does nothing when no row is selected, so the clipboard is not touched.
        /// </summary>
        public void CopySelection()
        {
            if (!CanCopySelection())
            {
                return;
            }
            List<string> lines = new List<string>();
            foreach (object item in members.SelectedItems)
            {
                lines.Add(item.ToString());
            }
            // The lines follow the order of the selected items; for example, selecting "North" and
            // "South" puts "North", a newline, then "South" on the clipboard.
            Clipboard.SetText(string.Join(Environment.NewLine, lines.ToArray()));
        }
    }
}

namespace Torvodex.Reporting.Forms
{
    /// <summary>
    /// The properties pane: a property grid over the selected repository or OLAP object; a change
    /// made in the grid is passed on as PropertyChanged.
    /// </summary>
    public class PropertiesPane : UserControl
    {
        private readonly IApplicationConnection connection;
        private readonly PropertyGrid grid;

        public PropertiesPane(IApplicationConnection connection)
        {
            this.connection = connection;
            grid = new PropertyGrid();
            grid.Dock = DockStyle.Fill;
            grid.ToolbarVisible = false;
            // Only edits made in the grid raise PropertyChanged; assigning SelectedObject does
            // not.
            grid.PropertyValueChanged += Grid_PropertyValueChanged;
            Controls.Add(grid);
        }

        public event EventHandler<Torvodex.Reporting.ObjectProperties.Common.PropertyChangedEventArgs> PropertyChanged;

        public object SelectedObject
        {
            get { return grid.SelectedObject; }
            set { grid.SelectedObject = value; }
        }

        public void RefreshView()
        {
            grid.Refresh();
        }

        /// <summary>The pane caption for an object: its name where it has one, else its type.</summary>
        public static string GetCaptionForObject(object o)
        {
            // A UniqueName property wins whenever the type has one, even if its value is null. For
            // example, an object with UniqueName null and Name "Sales" gets its type name as the
            // caption, because Name is never consulted.
            PropertyDescriptor name = TypeDescriptor.GetProperties(o)["UniqueName"] ?? TypeDescriptor.GetProperties(o)["Name"];
            object value = name == null ? null : name.GetValue(o);
            return value != null ? value.ToString() : o.GetType().Name;
        }

        private void Grid_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                // Nothing is raised when no handler is attached. For a nested property, the label
                // is that of the child item that changed.
                PropertyChanged(this, new Torvodex.Reporting.ObjectProperties.Common.PropertyChangedEventArgs(e.ChangedItem.Label, e.ChangedItem.Value));
            }
        }
    }
}
