/*
 * Filters grid rows on the client from per-column FilterControl settings, turns the same settings
 * into filter expression strings for server-side loading, and asks LoadDataCommand for more rows
 * as the vertical scrollbar nears its end. The client-side checks read each row's property by
 * reflection, using the name in FilterColumn. The expression builders fill
 * CurrentFilterConditions. Each load request packs StartRow, PageSize, CurrentSort and
 * CurrentFilterConditions into a LoadDataEventArgs and runs the command only when CanExecute
 * agrees. The editing helpers select a row, put it into edit mode, validate rows and reset row
 * status once a save or delete has finished.
 */
#region

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Threading;

using Dorveren.Common.Controls.Primitives;
using Dorveren.Common.Controls.Resources;
using Dorveren.Common.Helpers;

#endregion

namespace Dorveren.Common.Controls {
    public partial class DataGrid : Control {

        /// <summary>
        /// Returns false only when a text column filter with a non-blank column and a non-blank
        /// value rules the row out; otherwise the row is kept. Both sides are lowercased, so the
        /// match ignores case. Example: cell "Apple" with filter "app" passes STARTSWITH ("apple"
        /// starts with "app") and fails DOESNOTSTARTWITH.
        /// </summary>
        private bool CheckTextBoxFilters(FilterControl filterControl, object row) {
            if (filterControl.ColumnType == DataGridColumnTypes.TextColumn && !string.IsNullOrWhiteSpace(filterControl.FilterColumn) && !string.IsNullOrWhiteSpace(filterControl.FilterValue.ToString())) {
                // If the row type has no public property with this name, the filter is ignored and
                // the row is kept.
                PropertyInfo propertyInfo = row.GetType().GetProperty(filterControl.FilterColumn);
                if (propertyInfo != null) {
                    object obj = propertyInfo.GetValue(row, null);
                    // A null cell counts as empty text, so any positive test with a non-blank
                    // value rejects it, while the DOESNOT variants keep it.
                    if (obj == null) {
                        obj = string.Empty;
                    }
                    string cellText = obj.ToString().ToLower();
                    string controlText = filterControl.FilterValue.ToString().ToLower();
                    // FilterType values not handled here, such as the checkbox types, fall through
                    // and keep the row.
                    switch (filterControl.FilterType) {
                        case FilterType.CONTAINS:
                            if (!cellText.Contains(controlText))
                                return false;
                            break;

                        case FilterType.DOESNOTCONTAIN:
                            if (cellText.Contains(controlText))
                                return false;
                            break;

                        case FilterType.EQUALS:
                            if (!cellText.Equals(controlText))
                                return false;
                            break;

                        case FilterType.DOESNOTEQUAL:
                            if (cellText.Equals(controlText))
                                return false;
                            break;

                        case FilterType.STARTSWITH:
                            if (!cellText.StartsWith(controlText))
                                return false;
                            break;

                        case FilterType.DOESNOTSTARTWITH:
                            if (cellText.StartsWith(controlText))
                                return false;
                            break;

                        case FilterType.ENDSWITH:
                            if (!cellText.EndsWith(controlText))
                                return false;
                            break;

                        case FilterType.DOESNOTENDWITH:
                            if (cellText.EndsWith(controlText))
                                return false;
                            break;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Decides whether a checkbox column filter keeps the row. The cell may be a bool or an
        /// int, and a null cell counts as unchecked. A missing property, BOTH, or any other filter
        /// type keeps the row.
        /// </summary>
        private bool CheckCheckBoxFilters(FilterControl filterControl, object row) {
            if (filterControl.ColumnType == DataGridColumnTypes.CheckBoxColumn && !string.IsNullOrWhiteSpace(filterControl.FilterColumn)) {
                // Get the property for the column in the current row
                PropertyInfo propertyInfo = row.GetType().GetProperty(filterControl.FilterColumn);
                if (propertyInfo == null) {
                    return true;
                }
                object obj = propertyInfo.GetValue(row, null);
                if (obj == null) {
                    obj = false;
                }
                bool cellValue = false;
                // Only bool values and the ints 0 and 1 set cellValue. Any other int, such as 2,
                // and any other type, such as the string "true", leave it false, so those rows
                // count as unchecked.
                if (obj.GetType() == typeof (bool)) {
                    cellValue = (bool)obj;
                }
                if (obj.GetType() == typeof (int)) {
                    int intVal = (int)obj;
                    if (intVal == 0) {
                        cellValue = false;
                    }
                    if (intVal == 1) {
                        cellValue = true;
                    }
                }
                if (obj != null) {
                    switch (filterControl.FilterType) {
                        case FilterType.BOTH:
                            return true;

                        case FilterType.CHECKED:
                            if (cellValue == false) {
                                return false;
                            }
                            break;

                        case FilterType.NOTCHECKED:
                            if (cellValue == true) {
                                return false;
                            }
                            break;

                        default:
                            break;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Read by ShowUpdateFilter to lay out the headers, and by AssignFilterButtons to decide
        /// whether the options button is shown.
        /// </summary>
        public bool ShowFilter {
            get {
                return (bool)GetValue(ShowFilterProperty);
            }
            set {
                SetValue(ShowFilterProperty, value);
            }
        }

        public bool ShowOptionsMenu {
            get {
                return (bool)GetValue(ShowOptionsMenuProperty);
            }
            set {
                SetValue(ShowOptionsMenuProperty, value);
            }
        }

        /// <summary>
        /// Switches the header area between filter layout and plain layout. It uses
        /// GetTemplateChild, so it needs the control template to be applied already, and the
        /// top-right corner header must exist because it is used without a null check. With filters
        /// on, headers grow to 52 so a filter control fits beneath each title. With filters off,
        /// the height goes back to 24 and the corner headers to 25; column header styles are not
        /// touched in that branch.
        /// </summary>
        private void ShowUpdateFilter(DataGrid control) {
            if (control.ShowFilter) {
                control.ColumnHeaderHeight = 52;
                var topRight = (Primitives.DataGridColumnHeader)control.GetTemplateChild(DATAGRID_elementTopRightCornerHeaderName);
                topRight.Height = 52;
                var topLeft = (Primitives.DataGridColumnHeader)control.GetTemplateChild(DATAGRID_elementTopLeftCornerHeaderName);
                if (topLeft != null) {
                    topLeft.Height = 52;
                }
                foreach (var column in control.Columns) {
                    // Column kinds are matched by exact runtime type, so a subclass of one of
                    // these column types matches none of these branches. Template columns keep
                    // whatever header style they already have.
                    if (column.GetType() == typeof (DataGridTemplateColumn))
                        continue;

                    if (column.GetType() == typeof (DataGridSelectionCheckBoxColumn)) {
                        column.HeaderStyle = (Style)Application.Current.Resources["DataGridSelectAllCheckBoxColumn"];
                        column.Width = new DataGridLength(23);
                        continue;
                    }
                    if (column.GetType() == typeof (DataGridDrillDownColumn)) {
                        column.HeaderStyle = (Style)Application.Current.Resources["DataGridDrillDownColumnHeaderStyle"];
                        column.Width = new DataGridLength(DATAGRID_defaultRowHeight);
                        continue;
                    }

                    if (column.GetType() == typeof (DataGridTextColumn)) {
                        var tCol = (DataGridTextColumn)column;
                        // The header style is parsed at run time from XAML text built with this
                        // column's FilterColumn, so each header gets its own filter binding.
                        // Checkbox columns below are handled the same way.
                        column.HeaderStyle = (Style)XamlReader.Load(DataGridDynamicXaml.DataGridFilterColumnHeaderStyle(tCol.FilterColumn));
                    }
                    else if (column.GetType() == typeof (DataGridCheckBoxColumn)) {
                        var tCol = (DataGridCheckBoxColumn)column;
                        column.HeaderStyle = (Style)XamlReader.Load(DataGridDynamicXaml.DataGridFilterColumnHeaderStyle(tCol.FilterColumn));
                    }
                    else {
                        column.HeaderStyle = (Style)Application.Current.Resources["DataGridNoFilterColumnHeaderStyle"];
                    }
                }
            }
            else {
                control.ColumnHeaderHeight = 24;
                var topRight = (Primitives.DataGridColumnHeader)control.GetTemplateChild(DATAGRID_elementTopRightCornerHeaderName);
                topRight.Height = 25;
                var topLeft = (Primitives.DataGridColumnHeader)control.GetTemplateChild(DATAGRID_elementTopLeftCornerHeaderName);
                if (topLeft != null) {
                    topLeft.Height = 25;
                }
            }
        }

        /// <summary>
        /// Sets up the options and apply-filter buttons once; filterEventsAssigned stops the Click
        /// handlers being added again on later calls. The flag is set only after GridOptionsButton
        /// is found, so a call made before the template holds the button is retried next time. The
        /// button is visible if either ShowOptionsMenu or ShowFilter is true. Handlers are attached
        /// only while it is visible.
        /// </summary>
        private void AssignFilterButtons() {
            if (!filterEventsAssigned) {
                var gridOptionsButton = this.GetFirstChildByName<ImageButton>(o => o.Name == "GridOptionsButton");
                if (gridOptionsButton != null) {
                    if (ShowOptionsMenu) {
                        gridOptionsButton.Visibility = System.Windows.Visibility.Visible;
                    }
                    else {
                        gridOptionsButton.Visibility = System.Windows.Visibility.Collapsed;
                    }
                    if (ShowFilter) {
                        gridOptionsButton.Visibility = System.Windows.Visibility.Visible;
                    }
                    if (gridOptionsButton.Visibility == System.Windows.Visibility.Visible) {
                        gridOptionsButton.Click += ShowGridOptionsMenu;
                        ToolTipService.SetToolTip(gridOptionsButton, CommonStrings.GridSettings);
                        // Assign event to on/off filter
                        var applyFilterButton = this.GetFirstChildByName<ImageButton>(o => o.Name == "ApplyFilterButton");
                        ToolTipService.SetToolTip(applyFilterButton, CommonStrings.ApplyFilter);
                        applyFilterButton.Click += ApplyFilter;
                    }
                    filterEventsAssigned = true;
                }
            }
        }

        /// <summary>
        /// Handles the answer from the unsaved-changes dialog shown before filtering. A cancelled
        /// dialog leaves the edit open and the filter unchanged. Otherwise the pending edit is
        /// committed or discarded, and the client-side filter is applied again.
        /// </summary>
        private void UnsavedChangesFilterHandler(object sender, EventArgs e) {
            var dialogBox = (DialogBox)sender;
            bool? result = dialogBox.DialogResult;
            bool commitRows = result.Value;
            if (dialogBox.WasCanceled)
                return;
            if (commitRows) {
                dataGrid.CommitEdit();
            }
            else {
                dataGrid.CancelEdit();
            }
            var dataSource = (CollectionViewSource)ItemsSource;
            // Clearing the filter first makes the next assignment a real change, so the view runs
            // DataGridFilterPredicate again over its items.
            dataSource.View.Filter = null;
            dataSource.View.Filter = DataGridFilterPredicate;
        }

        /// <summary>
        /// Same dialog flow as UnsavedChangesFilterHandler, but afterwards it clears the filters.
        /// Every FilterControl under dataGrid gets an empty value and is reset to CONTAINS (text
        /// columns) or BOTH (checkbox columns), and then the view's filter is removed.
        /// </summary>
        private void UnsavedChangesClearFilterHandler(object sender, EventArgs e) {
            var dialogBox = (DialogBox)sender;
            bool? result = dialogBox.DialogResult;
            bool commitRows = result.Value;
            if (dialogBox.WasCanceled)
                return;
            if (commitRows) {
                dataGrid.CommitEdit();
            }
            else {
                dataGrid.CancelEdit();
            }
            IEnumerable<FilterControl> filterControls = dataGrid.GetAllChildren().OfType<FilterControl>();
            foreach (FilterControl filterControl in filterControls) {
                filterControl.FilterValue = string.Empty;
                if (filterControl.ColumnType == DataGridColumnTypes.TextColumn) {
                    filterControl.SelectContains(null, null);
                }
                if (filterControl.ColumnType == DataGridColumnTypes.CheckBoxColumn) {
                    filterControl.SelectBoth(null, null);
                }
            }
            var dataSource = (CollectionViewSource)dataGrid.ItemsSource;
            dataSource.View.Filter = null;
        }

        /// <summary>
        /// True while the view is adding a new item or editing an existing one. If ItemsSource is
        /// null or is not an IEditableCollectionView, the cast or the property read throws, and the
        /// catch reports false.
        /// </summary>
        public bool IsDirty {
            get {
                try {
                    var view = (IEditableCollectionView)ItemsSource;
                    return view.IsAddingNew || view.IsEditingItem;
                }
                catch (Exception) {
                    return false;
                }
            }
        }

        public bool IsTreeGrid {
            get {
                return (bool)GetValue(IsTreeGridProperty);
            }
            set {
                SetValue(IsTreeGridProperty, value);
            }
        }

        #region ********** Paging **********

        /// <summary>
        /// Only used with LiveScrolling. The null check on verticalScrollbar ensures
        /// OnVerticalScroll is subscribed only once, even when this is called repeatedly.
        /// </summary>
        private void SetupPagingEvents() {
            if (LiveScrolling) {
                if (verticalScrollbar == null) {
                    verticalScrollbar = GetTemplateChild(DATAGRID_elementVerticalScrollbarName) as ScrollBar;
                    verticalScrollbar.Scroll += OnVerticalScroll;
                }
            }
        }

        /// <summary>
        /// The sender is cast to ScrollBar, so this handler should only be attached to scrollbars.
        /// </summary>
        public void OnVerticalScroll(object sender, ScrollEventArgs e) {
            HandlePaging((ScrollBar)sender);
        }

        /// <summary>
        /// Requests the next page once the thumb reaches 95% of Maximum. Example: Value 950 with
        /// Maximum 1000 gives 95 and loads. With Maximum 0 and Value 0, 0/0 is NaN, which is caught
        /// by the string check, so a request is made.
        /// </summary>
        private void HandlePaging(ScrollBar scrollbar) {
            if (scrollbar == null) {
                return;
            }
            double percentage = scrollbar.Value/scrollbar.Maximum*100;
            if (percentage >= 95 || percentage.ToString() == "NaN") {
                ExecuteGetNextPage();
            }
        }

        /// <summary>
        /// Only recalculates when the visible row count has changed since the last call
        /// (lastCount). The scrollbar range then covers every source item at 22 units each; for
        /// example, 150 items give a Maximum of 3300.
        /// </summary>
        private void AdjustScrollBarHeight(ICollectionView collection) {
            if (LiveScrolling == false) {
                return;
            }
            int count = GetRowCount();
            if (lastCount != count) {
                lastCount = count;
                int heightPerRow = 22;
                verticalScrollbar.Minimum = 0;
                verticalScrollbar.Maximum = GetTotalCount()*heightPerRow;
            }
        }
        #endregion

        public ICommand LoadDataCommand {
            get {
                return GetValue(LoadDataCommandProperty) as ICommand;
            }
            set {
                SetValue(LoadDataCommandProperty, value);
            }
        }

        /// <summary>
        /// Called after rows are removed; OnDeleteComplete passes the number of rows remaining. A
        /// load is requested if the scrollbar is at 95% or more, its percentage is NaN, or
        /// removedRowCount reaches 95% of PageSize. Example: PageSize 50 and removedRowCount 48
        /// give 96%, so a page starting at row 48 is requested.
        /// </summary>
        public void CheckForNewPage(int removedRowCount) {
            if (LiveScrolling == false) {
                return;
            }
            double verticalScrollBarPercentage = verticalScrollbar.Value/verticalScrollbar.Maximum*100;
            double removedRowCountPercentage = ((double)removedRowCount/PageSize)*100;
            if (verticalScrollBarPercentage >= 95 || verticalScrollBarPercentage.ToString() == "NaN" || removedRowCountPercentage >= 95) {
                var pagingParms = new LoadDataEventArgs();
                pagingParms.StartRow = removedRowCount;
                pagingParms.PageSize = PageSize;
                pagingParms.SortDescriptors = CurrentSort;
                pagingParms.FilterConditions = CurrentFilterConditions;
                // No request is sent once the grid already holds TotalCount or more rows. This
                // check comes after the arguments are built, so building them has no effect in
                // that case.
                if (GetRowCount() >= TotalCount) {
                    return;
                }
                if (LoadDataCommand != null) {
                    if (LoadDataCommand.CanExecute(pagingParms)) {
                        LoadDataCommand.Execute(pagingParms);
                    }
                }
            }
        }

        /// <summary>
        /// StartRow is the current row count, so the next page follows the rows already loaded.
        /// Example: with 100 rows and PageSize 50, rows 100 onward are requested, using the current
        /// sort and filter conditions.
        /// </summary>
        private void ExecuteGetNextPage() {
            var pagingParms = new LoadDataEventArgs();
            pagingParms.StartRow = GetRowCount();
            pagingParms.PageSize = PageSize;
            pagingParms.SortDescriptors = CurrentSort;
            pagingParms.FilterConditions = CurrentFilterConditions;
            if (GetRowCount() >= TotalCount) {
                return;
            }
            if (LoadDataCommand != null) {
                if (LoadDataCommand.CanExecute(pagingParms)) {
                    LoadDataCommand.Execute(pagingParms);
                }
            }
        }
        /// <summary>
        /// Asks for data again from row 0 with the current sort. Like the other requests, it is
        /// skipped when the grid already holds at least TotalCount rows.
        /// </summary>
        private void ExecuteReSort() {
            var pagingParms = new LoadDataEventArgs();
            pagingParms.StartRow = 0;
            pagingParms.PageSize = PageSize;
            pagingParms.SortDescriptors = CurrentSort;
            pagingParms.FilterConditions = CurrentFilterConditions;
            if (GetRowCount() >= TotalCount) {
                return;
            }
            if (LoadDataCommand != null) {
                if (LoadDataCommand.CanExecute(pagingParms)) {
                    LoadDataCommand.Execute(pagingParms);
                }
            }
        }

        /// <summary>
        /// Rebuilds CurrentFilterConditions from scratch. Each builder returns something only for
        /// its own column type, so a single FilterControl adds at most one condition.
        /// </summary>
        private void SetCurrentFilterConditions() {
            CurrentFilterConditions.Clear();
            foreach (FilterControl filterControl in FilterControls) {
                string checkboxExpression = SetCheckboxExpression(filterControl);
                if (!string.IsNullOrEmpty(checkboxExpression)) {
                    CurrentFilterConditions.Add(checkboxExpression);
                }
                string textBoxExpression = SetTextBoxExpression(filterControl);
                if (!string.IsNullOrEmpty(textBoxExpression)) {
                    CurrentFilterConditions.Add(textBoxExpression);
                }
            }
        }

        /// <summary>
        /// Builds one condition string for a text column, or returns empty when the column type,
        /// column name or value does not qualify. Double quotes in the value are doubled so the
        /// value stays inside its string literal; for example, say "hi" becomes say ""hi"". Negated
        /// forms also match nulls: column Name with value ab under DOESNOTCONTAIN gives
        /// !Name.Contains("ab") || Name=null. Unlike the client-side check, no lowercasing is done.
        /// </summary>
        private string SetTextBoxExpression(FilterControl filterControl) {
            string filter = string.Empty;
            if ((filterControl.ColumnType == DataGridColumnTypes.TextColumn) && (!string.IsNullOrWhiteSpace(filterControl.FilterColumn)) && (!string.IsNullOrWhiteSpace(filterControl.FilterValue.ToString()))) {
                string filterValue = filterControl.FilterValue.ToString().Replace("\"", "\"\"");
                switch (filterControl.FilterType) {
                    case FilterType.CONTAINS:
                        filter = filterControl.FilterColumn + ".Contains(\"" + filterValue + "\")";
                        break;

                    case FilterType.DOESNOTCONTAIN:
                        filter = "!" + filterControl.FilterColumn + ".Contains(\"" + filterValue + "\") || " + filterControl.FilterColumn + "=null";
                        break;

                    case FilterType.EQUALS:
                        filter = filterControl.FilterColumn + ".Equals(\"" + filterValue + "\")";
                        break;

                    case FilterType.DOESNOTEQUAL:
                        filter = "!" + filterControl.FilterColumn + ".Equals(\"" + filterValue + "\") || " + filterControl.FilterColumn + "=null";
                        break;

                    case FilterType.STARTSWITH:
                        filter = filterControl.FilterColumn + ".StartsWith(\"" + filterValue + "\")";
                        break;

                    case FilterType.DOESNOTSTARTWITH:
                        filter = "!" + filterControl.FilterColumn + ".StartsWith(\"" + filterValue + "\") || " + filterControl.FilterColumn + "=null";
                        break;

                    case FilterType.ENDSWITH:
                        filter = filterControl.FilterColumn + ".EndsWith(\"" + filterValue + "\")";
                        break;

                    case FilterType.DOESNOTENDWITH:
                        filter = "!" + filterControl.FilterColumn + ".EndsWith(\"" + filterValue + "\") || " + filterControl.FilterColumn + "=null";
                        break;

                    default:
                        break;
                }
            }

            return filter;
        }

        /// <summary>
        /// Returns null for BOTH, which the caller's IsNullOrEmpty check treats as no condition.
        /// NOTCHECKED also matches null values, just as the client-side check treats a null cell as
        /// unchecked.
        /// </summary>
        private string SetCheckboxExpression(FilterControl filterControl) {
            string filter = string.Empty;
            if ((filterControl.ColumnType == DataGridColumnTypes.CheckBoxColumn) && (!string.IsNullOrWhiteSpace(filterControl.FilterColumn))) {
                switch (filterControl.FilterType) {
                    case FilterType.BOTH:
                        return null;

                    case FilterType.CHECKED:
                        filter = filterControl.FilterColumn + "= true";
                        break;

                    case FilterType.NOTCHECKED:
                        filter = filterControl.FilterColumn + "= false || " + filterControl.FilterColumn + "= null";
                        break;

                    default:
                        break;
                }
            }

            return filter;
        }

        /// <summary>
        /// Rebuilds the conditions and reloads from row 0. When no conditions exist, clearFilter is
        /// false and nothing was filtered before, the request is skipped because it would change
        /// nothing. IsFiltered follows only clearFilter, not whether any condition was produced. So
        /// a filter that was set before and is now blank still sends one reload with no conditions.
        /// </summary>
        private void ExecuteServerSideFilter(bool clearFilter) {
            SetCurrentFilterConditions();
            var pagingParms = new LoadDataEventArgs();
            pagingParms.StartRow = 0;
            pagingParms.PageSize = PageSize;
            pagingParms.SortDescriptors = CurrentSort;
            pagingParms.FilterConditions = CurrentFilterConditions;
            if (CurrentFilterConditions.Count == 0 && !clearFilter && !IsFiltered) {
                return;
            }
            IsFiltered = !clearFilter;
            if (LoadDataCommand != null) {
                if (LoadDataCommand.CanExecute(pagingParms)) {
                    LoadDataCommand.Execute(pagingParms);
                }
            }
        }

        #region ********** RecordCount **********

        /// <summary>
        /// The stored value goes through Convert.ToInt32 rather than a direct cast, so any numeric
        /// type it holds can be read as an int.
        /// </summary>
        public int RecordCount {
            get {
                return Convert.ToInt32(GetValue(RecordCountProperty));
            }
            set {
                SetValue(RecordCountProperty, value);
            }
        }
        #endregion
        #region ********** SelectedCount **********

        public int SelectedCount {
            get {
                return Convert.ToInt32(GetValue(SelectedCountProperty));
            }
            set {
                SetValue(SelectedCountProperty, value);
            }
        }
        #endregion
        #region ********** LiveScrolling **********

        public bool LiveScrolling {
            get {
                return (bool)GetValue(LiveScrollingProperty);
            }
            set {
                SetValue(LiveScrollingProperty, value);
            }
        }

        #endregion
        #region ********** PageSize **********

        public int PageSize {
            get {
                return (int)GetValue(PageSizeProperty);
            }
            set {
                SetValue(PageSizeProperty, value);
            }
        }

        #endregion
        #region ********** TotalCount **********
        public int TotalCount {
            get {
                return (int)GetValue(TotalCountProperty);
            }
            set {
                SetValue(TotalCountProperty, value);
            }
        }

        /// <summary>
        /// Change callback for TotalCount; it refreshes the counts using ItemsSource cast to
        /// ICollectionView.
        /// </summary>
        private static void OnTotalCountChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) {
            var control = d as DataGrid;
            control.UpdateCount((ICollectionView)control.ItemsSource);
        }
        #endregion

        /// <summary>
        /// Enumerates ItemsSource itself, so for a collection view it counts the items the view
        /// exposes after filtering. It walks every item on each call.
        /// </summary>
        public int GetRowCount() {
            if (ItemsSource == null) {
                return 0;
            }
            return ItemsSource.OfType<object>().Count();
        }

        /// <summary>
        /// Counts SourceCollection, the unfiltered items behind the view, which is why ItemsSource
        /// must be an ICollectionView here.
        /// </summary>
        public int GetTotalCount() {
            if (ItemsSource == null) {
                return 0;
            }
            int count = 0;
            var collection = (ICollectionView)ItemsSource;
            foreach (object o in collection.SourceCollection) {
                count++;
            }
            return count;
        }

        /// <summary>
        /// When a new collection view arrives, the grid watches its CollectionChanged and takes its
        /// SortDescriptions as CurrentSort for later load requests. newRows is cleared because the
        /// rows it holds belonged to the previous source.
        /// </summary>
        private void OnItemsSourceChangedActions(object sender, ItemsSourceChangedEventArgs e) {
            var control = (DataGrid)sender;
            IEnumerable newValue = e.NewCollection;
            if (newValue != null) {
                if (newValue is ICollectionView) {
                    var collection = (ICollectionView)newValue;
                    collection.CollectionChanged += OnSourceCollectionChanged;
                    CurrentSort = collection.SortDescriptions;
                }
            }
            newRows.Clear();
        }

        /// <summary>
        /// Marks newRow as added, re-runs the client-side filter when filtering is on and live
        /// scrolling is off, selects the row alone, and opens it for editing in the first editable
        /// column. A null row is ignored and returns null. There must be at least one column that
        /// GetFirstNonReadOnlyColumn accepts, because its DisplayIndex is read.
        /// </summary>
        public object AddRow(object newRow, bool validateOnNew = false) {
            if (newRow == null) {
                return null;
            }
            addingNew = true;
            newRows.Add(newRow);
            if (IsFiltered && LiveScrolling == false) {
                ApplyFilter(this, null);
            }
            SelectedItems.Clear();
            SelectedItem = newRow;
            CurrentColumn = GetFirstNonReadOnlyColumn();

            Focus(SelectedItem, CurrentColumn.DisplayIndex, true, validateOnNew);
            return newRow;
        }

        /// <summary>
        /// Walks Columns in collection order and returns the first column that is not read-only, a
        /// selection column, a drill-down column or a selection-checkbox column; it returns null
        /// when none qualifies.
        /// </summary>
        private DataGridColumn GetFirstNonReadOnlyColumn() {
            DataGridColumn firstColumn = null;
            foreach (DataGridColumn column in (IList<DataGridColumn>)Columns) {
                if ((column.IsReadOnly || IsSelectionColumn(column) || column.GetType() == typeof (DataGridDrillDownColumn) || column.GetType() == typeof (DataGridSelectionCheckBoxColumn)) == false) {
                    firstColumn = column;
                    break;
                }
            }
            return firstColumn;
        }

        /// <summary>
        /// Runs data-annotation validation on every source item, including all properties.
        /// allValidationResults is one list shared by every item, so its count is the total across
        /// all rows. If anything failed, the first invalid item is focused at a matching column, or
        /// at the first editable column if none matches. Returns true only when no errors were
        /// found.
        /// </summary>
        public bool ValidateAllRows() {
            var allValidationResults = new List<ValidationResult>();
            var invalidItems = new List<InValidItem>();
            var dataView = (ICollectionView)ItemsSource;
            foreach (object dataItem in dataView.SourceCollection) {
                if (Validator.TryValidateObject(dataItem, new ValidationContext(dataItem, null, null), allValidationResults, validateAllProperties: true) == false) {
                    invalidItems.Add(new InValidItem(dataItem, allValidationResults));
                }
            }
            foreach (InValidItem invalidItem in invalidItems) {
                ValidateEditingRow();
            }
            if (allValidationResults.Count > 0) {
                object dataItem = invalidItems[0].DataItem;
                List<ValidationResult> rowValidationResults = invalidItems[0].ValidationResult;
                int i = FindFirstInvalidColumn(rowValidationResults);
                if (i >= 0) {
                    Focus(dataItem, i);
                }
                else {
                    Focus(dataItem);
                }
            }
            return (allValidationResults.Count == 0);
        }

        /// <summary>
        /// The column loop is the outer one, so the first visible, editable column whose binding
        /// paths name a failed member wins, whatever order the errors come in. Example: with
        /// columns Name and Age and errors on Age then Name, Name's Index is returned. Returns -1
        /// when nothing matches.
        /// </summary>
        private int FindFirstInvalidColumn(List<ValidationResult> validationResults) {
            IList<DataGridColumn> displayedColumns = ColumnsInternal.GetDisplayedColumns(c => c.Visibility == Visibility.Visible && c.IsReadOnly == false);
            foreach (DataGridColumn dataGridColumn in displayedColumns) {
                foreach (ValidationResult validationResult in validationResults) {
                    foreach (string member in validationResult.MemberNames) {
                        if (string.IsNullOrEmpty(member) == false) {
                            if (dataGridColumn.BindingPaths.Contains(member)) {
                                return dataGridColumn.Index;
                            }
                        }
                    }
                }
            }
            return -1;
        }

        /// <summary>
        /// Marks every row as not new, valid and not dirty, updates its visual status, and then
        /// redraws the rows.
        /// </summary>
        public void ResetRowStatus() {
            var rows = dataGrid.GetAllRows();
            foreach (DataGridRow row in rows) {
                row.IsNew = false;
                row.IsValid = true;
                row.IsDirty = false;
                UpdateRowStatus(row);
            }
            RefreshRows(true, false);
        }
        #region ********** OnSave and Delete Methods **********
        /// <summary>
        /// To be called once a save has finished, so that rows lose their new or dirty marks and
        /// newRows starts empty.
        /// </summary>
        public void OnSaveComplete() {
            ResetRowStatus();
            newRows.Clear();
        }
        /// <summary>
        /// OldRowCount must hold the row count from before the delete. OldRowCount minus numDeleted
        /// equals the remaining row count. Example: 50 before and 47 after give numDeleted 3, and
        /// 47 is passed to CheckForNewPage.
        /// </summary>
        public void OnDeleteComplete() {
            ResetRowStatus();
            newRows.Clear();
            ResetValidationStatus();
            int numRowsAfter = GetRowCount();
            int numDeleted = OldRowCount - numRowsAfter;
            CheckForNewPage(OldRowCount - numDeleted);
        }
        #endregion

        public ValidationModes ValidationMode {
            get {
                return (ValidationModes)GetValue(ValidationModeProperty);
            }
            set {
                SetValue(ValidationModeProperty, value);
            }
        }

        /// <summary>
        /// Scrolls to the row, makes the given column current, selects the row and starts editing.
        /// The index is used directly into Columns, so it must be in range. EditingRow may not
        /// exist until the edit has started, so the new-row mark is applied later through the
        /// Dispatcher. With validateOnNew, validation is queued only if an editing row already
        /// exists, and it focuses and begins editing again first.
        /// </summary>
        public void Focus(object row, int displayIndex, bool isNew = false, bool validateOnNew = false) {
            ScrollIntoView(row, Columns[displayIndex]);
            CurrentColumn = Columns[displayIndex];
            SelectedItem = row;

            Focus();
            BeginEdit();
            if (isNew) {
                Dispatcher.BeginInvoke(delegate {
                    if (EditingRow != null) {
                        EditingRow.IsNew = true;
                        UpdateRowStatus(EditingRow);
                    }
                });
            }
            if (validateOnNew) {
                if (EditingRow != null) {
                    Dispatcher.BeginInvoke(delegate {
                        Focus();
                        BeginEdit();
                        ValidateEditingRow();
                    });
                }
            }
        }

        /// <summary>
        /// Same as the indexed overload, but it uses the first editable column and neither marks
        /// the row as new nor validates it.
        /// </summary>
        public void Focus(object row) {
            ScrollIntoView(row, GetFirstNonReadOnlyColumn());
            CurrentColumn = GetFirstNonReadOnlyColumn();
            SelectedItem = row;

            Focus();
            BeginEdit();
        }
    }
}
