/*
 * Represents one report object as a node in the utility pane and supplies its name for display,
 * sorting, clipboard text and drag and drop. The constructor subscribes to the report object's
 * Changed event, and through OnListChanged to the Updated event of its current list; both events
 * lead to Refresh, and UnsubscribeEvents removes them. Expanding the node runs OnBranchOpening,
 * which adds five built-in attribute children and then one child per column. Report and relational
 * lists take their columns from a calculated reader, and other lists take them from their column
 * definitions. Context menu and toolbar commands either refresh the node or forward preview and
 * properties requests to the parent pane.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows.Forms;
using Torvodex.Common.Controls;
using AlnoLix.ObjectModel;
using Torvodex.ListControls;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common.Constants;
using Torvodex.Reporting.Common.Diagnostics.Exceptions;
using Torvodex.Reporting.Common.Resources;
using Torvodex.Reporting.Common.Util;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.Panes.Events;
using Torvodex.Reporting.Panes.Resources;
using System.Threading;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.Panes
{
    namespace UtilityPane
    {
        /// <summary>
        /// Implements PaneObjectBase
        /// </summary>
        sealed class ReportObject : UtilityPaneObjectBase
        {
            #region -= data =-

            /// <summary>
            /// Report compatible for onVision 2.x
            /// </summary>
            private IReportObject _reportObject;

            /// <summary>
            /// Holds the list currently taken from the report object; OnListChanged replaces it and
            /// moves the Updated subscription, so at most one list is subscribed at a time.
            /// </summary>
            private Torvodex.Olap.ObjectModel.IList _list;
            #endregion

            #region -= constructor =-

            /// <summary>
            /// Initializes a new instance of ReportObject.
            /// </summary>
            /// <param name="parentPaneObject">Parent object of this type.</param>
            /// <param name="object">The underlying report object</param>
            public ReportObject(PaneObjectBase parentPaneObject, IReportObject @object)
                : base(parentPaneObject)
            {
                // The Changed subscription made here is the one UnsubscribeEvents removes.
                this._reportObject = @object;
                this._reportObject.Changed += new System.EventHandler<ReportObjectChangedEventArgs>(this.Object_Changed);
                // With _list still null, OnListChanged only subscribes. If the report has no list,
                // OnBranchOpening later returns without adding children.
                this.OnListChanged();
            }

            #endregion

            #region -= properties =-

            /// <summary>
            /// ReportObject.Object
            /// </summary>
            public override object Object
            {
                get { return this._reportObject; }
            }

            /// <summary>
            /// ReportObject.Name
            /// </summary>
            public override string Name
            {
                get
                {
                    return this._reportObject.Name;
                }
            }

            /// <summary>
            /// ReportObject.Description
            /// </summary>
            public override string Description
            {
                get
                {
                    // The description is the report name again, so both show the same text.
                    return this.Name;
                }
            }
            #endregion

            #region -= public methods =-

            /// <summary>
            /// ReportObject.CompareTo
            /// </summary>
            /// <param name="paneObjectBase">Other object</param>
            /// <returns></returns>
            public override int CompareTo(PaneObjectBase paneObjectBase)
            {
                // UtilityPane objects are unique and comparable to UtilityPane objects only:
                if (paneObjectBase is ReportObject)
                {
                    // Compares the names case-sensitively (ignoreCase is false) under the current
                    // UI culture. As a result, names differing only in case are not equal, and
                    // culture rules decide their order.
                    return string.Compare(this.Name, paneObjectBase.Name,
                        false, System.Threading.Thread.CurrentThread.CurrentUICulture);
                }

                // Any other pane object type reaches this throw instead of producing an ordering;
                // so does null, because null is not a ReportObject.
                throw new System.NotImplementedException();
            }


            /// <summary>
            /// ReportObject.GetDataPresent
            /// </summary>
            /// <param name="format">DataFormat</param>
            /// <returns>Data</returns>
            public override bool GetDataPresent(string format)
            {
                return this.GetDataPresent(format, false);
            }

            /// <summary>
            /// ReportObject.GetDataPresent
            /// </summary>
            /// <param name="format">DataFormat</param>
            /// <param name="autoConvert">Automatically convert format</param>
            /// <returns>Data</returns>
            public override bool GetDataPresent(string format, bool autoConvert)
            {
                // Allow GetData for Drag and Drop on client only:
                if (this.ApplicationContext.ApplicationInfo.Type != ApplicationType.Server &&
                    format == CustomDataFormats.PaneDaDDataFormat)
                {
                    // The pane drag-and-drop format is reported present only when the application
                    // type is not Server. On a server that format falls through to the checks
                    // below and finally to the base class.
                    return true;
                }

                // Allow GetData of Report Object window:
                if (format == DataFormats.UnicodeText || format == DataFormats.Text || format == CustomDataFormats.ReportObject)
                {
                    // Both text formats and the report object format are always reported present;
                    // GetData answers the text formats with the report name.
                    return true;
                }

                // Any other format is answered by the base class.
                return base.GetDataPresent(format, autoConvert);
            }

            /// <summary>
            /// ReportObject.GetFormats
            /// </summary>
            /// <returns>Array of strings</returns>
            public override string[] GetFormats()
            {
                return this.GetFormats(false);
            }

            /// <summary>
            /// ReportObject.GetFormats
            /// </summary>
            /// <param name="autoConvert">Automatically convert format</param>
            /// <returns>Array of strings</returns>
            public override string[] GetFormats(bool autoConvert)
            {
                StringCollection values = new StringCollection();
                // Base formats come first; the report object format and the pane drag format are
                // appended after them, and the collection is then copied into an array of exactly
                // its size.
                values.AddRange(base.GetFormats(autoConvert));

                values.Add(CustomDataFormats.ReportObject);
                values.Add(CustomDataFormats.PaneDaDDataFormat);

                string[] renderValue = new string[values.Count];
                values.CopyTo(renderValue, 0);

                return renderValue;
            }

            /// <summary>
            /// ReportObject.GetData
            /// </summary>
            /// <param name="format">DataFormat</param>
            /// <returns>Data</returns>
            public override object GetData(string format)
            {
                return this.GetData(format, false);
            }

            /// <summary>
            /// ReportObject.GetData
            /// </summary>
            /// <param name="format">DataFormat</param>
            /// <param name="autoConvert">Automatically convert format</param>
            /// <returns>Data</returns>
            public override object GetData(string format, bool autoConvert)
            {
                // Text requests are answered with the name before the base class is consulted, so
                // base data can never replace the plain or Unicode text.
                if (format == DataFormats.UnicodeText || format == DataFormats.Text)
                {
                    return this._reportObject.Name;
                }

                // For every other format the base class is asked first; only a null from it lets
                // the custom formats below be tried.
                object data = base.GetData(format, autoConvert);

                if (data != null)
                {
                    return data;
                }

                // Both the report object format and the report object member format yield the bare
                // report name.
                if (format == CustomDataFormats.ReportObject || format == CustomDataFormats.ReportObjectMember)
                {
                    return this._reportObject.Name;
                }

                if (format == CustomDataFormats.PaneDaDDataFormat)
                {
                    // The drag format carries the report name after passing it through
                    // CustomDataFormats.Encode.
                    return CustomDataFormats.Encode(this._reportObject.Name);
                }

                // Formats that neither the base class nor this class recognises yield null.
                return null;
            }

            #endregion

            #region -= protected methods =-

            /// <summary>
            /// ReportObject.GetNodeIconIndex
            /// </summary>
            /// <param name="icon">Icon type</param>
            /// <returns>Icon index</returns>
            protected override int GetNodeIconIndex(IconType icon)
            {
                // The result stays -1 unless the context object is a report or a cube, which get
                // the two fixed indexes below.
                int iconIndex = -1;
                if (this._reportObject.ContextObject.ID.Type == ContextObjectType.Report)
                {
                    iconIndex = 348;
                }
                else if (this._reportObject.ContextObject.ID.Type == ContextObjectType.Cube)
                {
                    iconIndex = 189;
                }

                return iconIndex;
            }

            /// <summary>
            /// ReportObject.OnNodeDoubleClick
            /// </summary>
            protected override ListViewCommands OnNodeDoubleClick()
            {
                // Double-click is reported as not processed by this node.
                return ListViewCommands.NotProcessed;
            }

            /// <summary>
            /// ReportObject.OnBranchOpening
            /// </summary>
            protected override bool OnBranchOpening()
            {
                // Without a report object or a list, the method returns true without adding any
                // children.
                if (this._reportObject == null || this._list == null)
                {
                    return true;
                }

                // Document updates are suspended while children are added and resumed before
                // returning, even when an exception is thrown in between.
                this.Document.Update = false;
                try
                {

                // Numbers children in insertion order across the built-in attributes and the
                // column attributes alike, so a column's position follows directly after the fifth
                // built-in attribute.
                int childIndex = 0;
                // Keeps the three ATTRIBUTEn nodes so that their names can later receive up to
                // three column names; the unique-name and caption attributes are added but not
                // kept.
                Attribute[] attributes = new Attribute[3];
                this.AddChild(new Attribute(this, childIndex++, Strings.UtilityPane_UniqueName,
                    "UNIQUE_NAME", Attribute.AttributeType.BuildIn));
                this.AddChild(new Attribute(this, childIndex++, Strings.UtilityPane_Caption,
                    "CAPTION", Attribute.AttributeType.BuildIn));
                attributes[0] = this.AddChild(new Attribute(this, childIndex++, Strings.UtilityPane_Attribute1,
                    "ATTRIBUTE1", Attribute.AttributeType.BuildIn)) as Attribute;
                attributes[1] = this.AddChild(new Attribute(this, childIndex++, Strings.UtilityPane_Attribute2,
                    "ATTRIBUTE2", Attribute.AttributeType.BuildIn)) as Attribute;
                attributes[2] = this.AddChild(new Attribute(this, childIndex++, Strings.UtilityPane_Attribute3,
                    "ATTRIBUTE3", Attribute.AttributeType.BuildIn)) as Attribute;

                // Report and relational lists are calculated to read their actual column names;
                // any other list type only has column definitions, from which captions are
                // derived.
                if ((this._list.Type & ListType.Report) == ListType.Report ||
                    (this._list.Type & ListType.Relational) == ListType.Relational)
                {
                    // Set when the model does not use the line or row number as index; the
                    // reader's first column is then excluded from renaming. A model of any other
                    // class leaves the flag false.
                    bool needToDeleteNullFirstColumn = false;
                    if ((this._list.Type & ListType.Report) == ListType.Report)
                    {
                        var reportListModel = this._list.Model as Torvodex.List.Executor.ListObjectModel.RelationalListModel;
                        if (reportListModel != null)
                        {
                            needToDeleteNullFirstColumn = !reportListModel.LineNumberAsIndex;
                        }
                    }
                    else if ((this._list.Type & ListType.Relational) == ListType.Relational)
                    {
                        var dataLinkListModel = this._list.Model as Torvodex.List.Executor.ListObjectModel.DataLinkListModel;
                        if (dataLinkListModel != null)
                        {
                            needToDeleteNullFirstColumn = !dataLinkListModel.RowNumberAsIndex;
                        }
                    }

                    // The reader is disposed by the using block once all column names have been
                    // read.
                    using (var reader = this._list.Calculate(true))
                    {
                        List<string> columnNames = new List<string>();
                        int index = 0;
                        // Example: with the flag set and columns X, Y, Z and W, X is skipped for
                        // renaming, Y, Z and W are appended in parentheses to the three attribute
                        // names, and all four columns still become custom children.
                        foreach (string column in reader.Columns)
                        {
                            // Once index reaches 3, no further names are changed, but every
                            // remaining column is still considered for a child node.
                            if (index < attributes.Length)
                            {
                                if (needToDeleteNullFirstColumn)
                                {
                                    // Only the first column is skipped; clearing the flag lets the
                                    // next column rename ATTRIBUTE1.
                                    needToDeleteNullFirstColumn = false;
                                }
                                else
                                {
                                    attributes[index].ChangeName(string.Format("{0} ({1})",
                                        attributes[index].Name, column));
                                    index++;
                                }
                            }

                            // A repeated column name produces only one child, for its first
                            // occurrence. The renaming above happens before this check, so with
                            // columns A, A both ATTRIBUTE1 and ATTRIBUTE2 get "(A)" while only one
                            // A child is added.
                            if (!columnNames.Contains(column))
                            {
                                columnNames.Add(column);
                                this.AddChild(new Attribute(this, childIndex++, column, column,
                                    Attribute.AttributeType.Custom));
                            }
                        }
                    }
                }
                // Caption expression:
                else
                {
                    // No data, just the columnnames:
                    int index = 0;
                    // On this path every column becomes a child, with no duplicate check.
                    // Expression columns get their caption from the formula parser against the
                    // report's context object, property columns from the member-properties
                    // translator, and any other column gets an empty caption.
                    foreach (Torvodex.List.Executor.ListObjectModel.TypedString column in this._list.Columns)
                    {
                        string caption;
                        if (column.Type == Torvodex.List.Executor.ListObjectModel.ValueType.Expression)
                        {
                            caption = this.Document.ApplicationContext.FormulaParser.ToCaption(column.Value, this._reportObject.ContextObject);
                        }
                        else if (column.Type == Torvodex.List.Executor.ListObjectModel.ValueType.Property)
                        {
                            caption = Torvodex.Olap.ObjectModel.MemberPropertiesTranslator.Instance.GetCaption(column.Value);
                        }
                        else
                        {
                            caption = string.Empty;
                        }

                        // As above, only the first three columns are appended to ATTRIBUTE1 to
                        // ATTRIBUTE3; here no column is skipped.
                        if (index < attributes.Length)
                        {
                            attributes[index].ChangeName(string.Format("{0} ({1})",
                                attributes[index].Name, caption));
                            index++;
                        }

                        // The raw column value is passed where the built-in attributes pass
                        // identifiers such as UNIQUE_NAME, while the derived caption becomes the
                        // display text.
                        this.AddChild(new Attribute(this, childIndex++,
                            caption,
                            column.Value, Attribute.AttributeType.Custom));
                    }
                }
                

                }
                finally
                {
                    this.Document.Update = true;
                }
                return true;
            }

            /// <summary>
            /// ReportObject executes commands
            /// </summary>
            /// <param name="cmdID">Command identification</param>
            /// <param name="position"></param>
            /// <returns>Command handled</returns>
            protected override bool OnCommand(CommandIndexes cmdID, int position)
            {
                // The base class handles commands first; only commands it declines reach the
                // switch.
                if (base.OnCommand(cmdID, position))
                {
                    return true;
                }

                switch (cmdID)
                {
                    case CommandIndexes.Refresh:
                        this.Refresh();
                        return true;

                    case CommandIndexes.Open:
                        // Open asks the parent pane for a preview of the current list, which is
                        // null when the report has no list.
                        this.Document.ParentPane.OnCommand(this, new PaneCommandEventArgs(
                            PaneCommand.NodePreview, this._list));
                        return true;

                    case CommandIndexes.Properties:
                        // Properties passes the tree node's user data to the parent pane rather
                        // than the report object itself.
                        this.Document.ParentPane.OnCommand(this, new PaneCommandEventArgs(
                                PaneCommand.NodeProperties, this.m_treeNode.UserData));
                        return true;
                }

                // Commands that neither the base class nor this switch handles return false.
                return false;
            }

            /// <summary>
            /// ReportObject.Context Menu Item list
            /// </summary>
            protected override System.Collections.IEnumerator ContextMenuItems
            {
                get
                {
                    // The menu is built once on first access and cached; later calls enumerate the
                    // same container.
                    if (this._contextMenuItems == null)
                    {
                        MenuBuilder menu = new MenuBuilder();
                        this._contextMenuItems = menu.CreateContainer();
                        
                        menu.AddItem(Strings.MI_Preview, CommandIndexes.Open, (int)Images.Preview);

                        menu.AddSeparator();


                        menu.AddItem(Strings.MI_Refresh, CommandIndexes.Refresh,
                            Images.Refresh, Keys.F5);
                    }

                    return this._contextMenuItems.GetEnumerator();
                }
            }

            /// <summary>
            /// ReportObject.Toolbar Item list
            /// </summary>
            protected override System.Collections.IEnumerator ToolbarItems
            {
                get
                {
                    // The toolbar is built once on first access and cached; later calls enumerate
                    // the same container, which holds only the default toolbar items.
                    if (this._toolbarItems == null)
                    {
                        var toolbarBuilder = new ToolbarBuilder();
                        this._toolbarItems = toolbarBuilder.CreateContainer();

                        PaneObjectBase.AddDefaultToolbarItems(toolbarBuilder, false);
                    }

                    return this._toolbarItems.GetEnumerator();
                }
            }

            #endregion

            #region -= private methods =-

            /// <summary>
            /// ReportObject.Object_Changed
            /// </summary>
            /// <param name="sender">The IReportObject sending the event.</param>
            /// <param name="e">The ReportObjectChangedEventArgs.</param>
            private void Object_Changed(object sender, ReportObjectChangedEventArgs e)
            {
                // A Definition change first moves the list subscription and then refreshes. A Name
                // change returns without refreshing. Any other property only refreshes.
                switch (e.Property)
                {
                    // List or Caption Expression changed:
                    case ReportObjectProperty.Definition:
                        this.OnListChanged();
                        break;

                    // Name changed:
                    case ReportObjectProperty.Name:
                        return;
                }

                this.Refresh();
            }

            /// <summary>
            /// OnList(Data)Changed
            /// </summary>
            private void OnListChanged()
            {
                // Unregister receiving events for old list:
                if (this._list != null)
                {
                    // Detaching before replacing stops the old list from refreshing this node once
                    // it has been swapped out.
                    this._list.Updated -= this.List_Updated;
                }

                // Get list and register events:
                this._list = this._reportObject.List;

                // The report may have no list; the field then stays null and nothing is
                // subscribed.
                if (this._list != null)
                {
                    this._list.Updated += this.List_Updated;
                }
            }

            /// <summary>
            /// List_Updated
            /// </summary>
            private void List_Updated(object sender, System.EventArgs e)
            {
                // Any update of the list refreshes the node, whatever the event data says.
                this.Refresh();
            }

            /// <summary>
            /// UnsubscribeEvents
            /// </summary>
            protected override void UnsubscribeEvents()
            {
                // Removes both subscriptions made by the constructor and OnListChanged. _list is
                // not cleared, so a later OnListChanged would detach from it again, which has no
                // effect for C# events.
                this._reportObject.Changed -= this.Object_Changed;

                if (this._list != null)
                {
                    this._list.Updated -= this.List_Updated;
                }
            }
            #endregion
        }
    }
}
