using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Data;
using System.Collections;


namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Displays two list collections, allowing the User to move items from one list to the other.
    /// </summary>
    public  class DualListExchange : Control
    {
       #region Private Member Fields
        /// <summary>
        /// A collection of collumns displayed in the Selected Items Data Grid.

        /// </summary>
        private ObservableCollection<DataGridColumn> selectedGridColumns = new ObservableCollection<DataGridColumn>();

        /// <summary>
        /// A collection of collumns displayed in the Available Items Data Grid.

        /// </summary>
        private ObservableCollection<DataGridColumn> availableGridColumns = new ObservableCollection<DataGridColumn>();

        /// <summary>
        /// A reference to the Selected Items data grid.
        /// </summary>
        public DataGrid SelectedDataGrid;

        /// <summary>
        /// A reference to the Available Items data grid.

        /// </summary>
        public DataGrid AvailableDataGrid;

        /// <summary>
        /// A reference to the Move Items Selected Button.

        /// </summary>
        public ImageButton SelectButton;

        /// <summary>
        /// A reference to the Remove Items From the Selection Button.

        /// </summary>
        public ImageButton DeselectButton;

        /// <summary>
        /// A reference to the Move Selected Items Up Button.

        /// </summary>
        public ImageButton MoveUpButton;

        /// <summary>
        /// A reference to the Move Selected Items Down Button.

        /// </summary>
        public ImageButton MoveDownButton;

        /// <summary>
        /// Indicates whether the Filter will show on the Selected grid.
        /// </summary>
        public static readonly DependencyProperty SelectedShowFilterProperty = DependencyProperty.Register("SelectedShowFilter", typeof(bool), typeof(DualListExchange), new PropertyMetadata(false));

        /// <summary>
        /// Indicates whether the Filter will show on the Available grid.
        /// </summary>
        public static readonly DependencyProperty AvailableShowFilterProperty = DependencyProperty.Register("AvailableShowFilter", typeof(bool), typeof(DualListExchange), new PropertyMetadata(false));
        
        /// <summary>
        /// Indicates whether the grid LiveScrolling will be enabled on the Available grid.
        /// </summary>
        public static DependencyProperty AvailableLiveScrollingProperty = DependencyProperty.Register("LiveScrolling", typeof(bool), typeof(DualListExchange), new PropertyMetadata(false));

        /// <summary>
        /// Indicates whether the grid will have IsReadOnly=False on the Available grid.
        /// </summary>
        public static DependencyProperty AvailableIsEditableProperty = DependencyProperty.Register("AvailableIsEditable", typeof(bool), typeof(DualListExchange), new PropertyMetadata(false));

        /// <summary>
        /// Indicates whether the grid will have IsReadOnly=False on the Selected Grid.
        /// </summary>
        public static DependencyProperty SelectedIsEditableProperty = DependencyProperty.Register("SelectedIsEditable", typeof(bool), typeof(DualListExchange), new PropertyMetadata(false));

        #endregion

        #region Public Methods
        /// <summary>
        /// Creates a new instance of the DualListExchange class.
        /// </summary>

        public DualListExchange()
        {
            // Ties the control to its default style, so OnApplyTemplate only runs once a style for
            // this type supplies a template.
            DefaultStyleKey = typeof(DualListExchange);
          
        }

 
        /// <summary>
        /// Wires up the template parts and copies the current property values onto the two grids.
        /// The four buttons are cast and subscribed without a null check, so the template must
        /// contain all four with these exact names. The grids and labels are optional.
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // A direct cast throws if the template part exists but is not an ImageButton. The
            // button names matter later, because the move logic tells Up from Down by Name.
            SelectButton = (ImageButton)GetTemplateChild("SelectButton");
            SelectButton.Click += new RoutedEventHandler(SelectButton_Click);

            DeselectButton = (ImageButton)GetTemplateChild("DeselectButton");
            DeselectButton.Click += new RoutedEventHandler(DeselectButton_Click);

            MoveUpButton = (ImageButton)GetTemplateChild("MoveUpButton");
            // MoveUp and MoveDown share one handler, which tells them apart by the sender's Name.
            MoveUpButton.Click += new RoutedEventHandler(MoveRows_Click);

            MoveDownButton = (ImageButton)GetTemplateChild("MoveDownButton");
            MoveDownButton.Click += new RoutedEventHandler(MoveRows_Click);


            AvailableDataGrid = (DataGrid)GetTemplateChild("AvailableGrid");
          
            if (AvailableDataGrid != null)
            {
                // This guarantees a collection before wrapping it. Assigning it raises
                // OnAvailableItemsPropertyChanged, which sets ItemsSource, and the next line then
                // sets it again.
                if (AvailableItems.IsNull())
                {
                    AvailableItems = new ObservableCollection<object>();
                }
                // The grid binds to a PagedCollectionView over the collection rather than to the
                // collection itself. Later Add and Remove calls on AvailableItems reach the grid
                // through that view.
                AvailableDataGrid.ItemsSource = new PagedCollectionView(AvailableItems);

                // Columns added to AvailableGridColumns before the template is applied are only
                // copied here. Columns added afterwards never reach the grid.
                foreach (DataGridColumn rColumn in availableGridColumns)
                {
                    AvailableDataGrid.Columns.Add(rColumn);
                }

                // An explicit height is applied only when the control is not stretched. Otherwise
                // the grid sizes to its layout slot.
                if (VerticalAlignment != System.Windows.VerticalAlignment.Stretch)
                {
                    AvailableDataGrid.Height = GridHeight;
                }
        
                // These values are copied once, at template time. Of these settings, only PageSize
                // and TotalCount have change callbacks that update the grid later; changing the
                // others afterwards leaves this grid as it was.
                AvailableDataGrid.ShowFilter = AvailableShowFilter;
                AvailableDataGrid.LoadDataCommand = AvailableLoadDataCommand;
                AvailableDataGrid.LiveScrolling = AvailableLiveScrolling;
                AvailableDataGrid.PageSize = AvailablePageSize;
                AvailableDataGrid.TotalCount = AvailableTotalCount;
                AvailableDataGrid.IsReadOnly = !AvailableIsEditable;

                // MultiSelectItems is read only here, so changing it after the template is applied
                // does not change the grids' selection mode.
                if (MultiSelectItems)
                {
                    AvailableDataGrid.SelectionMode = DataGridSelectionMode.Extended;
                }
                else
                {
                    AvailableDataGrid.SelectionMode = DataGridSelectionMode.Single;
                }
            }

            Label lbl = (Label)GetTemplateChild("AvailableGridLabel");

            if (lbl != null && AvailableListLabel != null)
            {
                lbl.Content = AvailableListLabel;
            }


            SelectedDataGrid = (DataGrid)GetTemplateChild("SelectedGrid");

            // Same setup as the Available grid, but the Selected grid gets no paging, live
            // scrolling or load command.
            if (SelectedDataGrid.IsNotNull())
            {
                if (SelectedItems.IsNull())
                {
                    SelectedItems = new ObservableCollection<object>();
                }
                SelectedDataGrid.ItemsSource = new PagedCollectionView(SelectedItems);
                SelectedDataGrid.ShowFilter = SelectedShowFilter;
                SelectedDataGrid.IsReadOnly = !SelectedIsEditable;

                foreach (DataGridColumn rColumn in selectedGridColumns)
                {
                    SelectedDataGrid.Columns.Add(rColumn);
                }

                if (VerticalAlignment != System.Windows.VerticalAlignment.Stretch)
                {
                    SelectedDataGrid.Height = GridHeight;
                }

                if (MultiSelectItems)
                {
                    SelectedDataGrid.SelectionMode = DataGridSelectionMode.Extended;
                }
                else
                {
                    SelectedDataGrid.SelectionMode = DataGridSelectionMode.Single;
                }

            }

            lbl = (Label)GetTemplateChild("SelectedGridLabel");

            if (lbl.IsNotNull() && SelectedListLabel.IsNotNull())
            {
                lbl.Content = SelectedListLabel;
            }

            // IsEnabled may have been set before the buttons existed, and its change callback
            // found nothing to update then. This brings the buttons in line with the current
            // value.
            SetButtonEnabledState(this, IsEnabled);
        }

        /// <summary>

        /// Gets a collection of columns displayed in the Selected Items Data Grid.


        /// </summary>

        public ObservableCollection<DataGridColumn> SelectedGridColumns
        {

            get
            {

                return selectedGridColumns;

            }

        }


        /// <summary>

        /// Gets a collection of columns displayed in the Available Items Data Grid.


        /// </summary>

        public ObservableCollection<DataGridColumn> AvailableGridColumns
        {

            get
            {

                return availableGridColumns;

            }

        }

        #endregion

        #region Dependency Properties and event handlers
        /// <summary>

        /// Identifies the AvailableItems dependency property.

        /// </summary>

        public static readonly DependencyProperty AvailableItemsProperty =

            DependencyProperty.Register("AvailableItems",

            typeof(ObservableCollection<object>),

            typeof(DualListExchange),

            new PropertyMetadata(null, new PropertyChangedCallback(OnAvailableItemsPropertyChanged)));


        /// <summary>

        /// Gets or sets a collection of available items.

        /// </summary>

        /// <value>
        /// The available items.
        /// </value>

        public ObservableCollection<object> AvailableItems
        {

            get { return (ObservableCollection<object>)GetValue(AvailableItemsProperty); }

            set { SetValue(AvailableItemsProperty, value); }

        }


        /// <summary>

        /// Action to perform after the Available Items dependency property has been changed.

        /// </summary>

        /// <param name="sender">Object that fired this event.</param>

        /// <param name="e">A collection of event data.</param>

        private static void OnAvailableItemsPropertyChanged(DependencyObject sender,

            DependencyPropertyChangedEventArgs e)
        {

            DualListExchange dualList = (DualListExchange)sender;

            if (dualList.AvailableDataGrid != null)
            {

                // A new collection needs a new PagedCollectionView, because the old view still
                // wraps the previous collection. Before the template is applied there is no grid
                // yet, and OnApplyTemplate does the wrapping instead.
                dualList.AvailableDataGrid.ItemsSource = new PagedCollectionView((ObservableCollection<object>)e.NewValue);

            }
            dualList.AvailableItems = (ObservableCollection<object>)e.NewValue;
        }

        /// <summary>

        /// Identifies the AvailableListLabel dependency property.

        /// </summary>

        public static readonly DependencyProperty AvailableListLabelProperty =

            DependencyProperty.Register("AvailableListLabel",

            typeof(string),

            typeof(DualListExchange),

            null);


        /// <summary>

        /// Gets or sets the available list label.

        /// </summary>

        /// <value>
        /// The available list label.
        /// </value>

        public string AvailableListLabel
        {

            get { return (string)GetValue(AvailableListLabelProperty); }

            set { SetValue(AvailableListLabelProperty, value); }

        }


        /// <summary>

        /// Identifies the SelectedItems dependency property.

        /// </summary>

        public static readonly DependencyProperty SelectedItemsProperty =

            DependencyProperty.Register("SelectedItems",

            typeof(ObservableCollection<object>),

            typeof(DualListExchange),

            new PropertyMetadata(null, new PropertyChangedCallback(OnSelectedItemsPropertyChanged)));


        /// <summary>

        /// Gets or sets a collection of selected items.

        /// </summary>

        /// <value>

        /// The selected items.

        /// </value>

        public ObservableCollection<object> SelectedItems
        {

            get { return (ObservableCollection<object>)GetValue(SelectedItemsProperty); }

            set { SetValue(SelectedItemsProperty, value); }

        }

        /// <summary>

        /// Action to perform after the Selected Items dependency property has been changed.

        /// </summary>

        /// <param name="sender">Object that fired this event.</param>

        /// <param name="e">A collection of event data.</param>

        private static void OnSelectedItemsPropertyChanged(DependencyObject sender,

            DependencyPropertyChangedEventArgs e)
        {

            DualListExchange dualList = (DualListExchange)sender;

            if (dualList.SelectedDataGrid != null)
            {

                // Rewraps the new collection for the grid. MoveRows_Click relies on this, because
                // it replaces SelectedItems with a new collection rather than reordering the
                // existing one.
                dualList.SelectedDataGrid.ItemsSource = new PagedCollectionView((ObservableCollection<object>)e.NewValue);

            }
            dualList.SelectedItems = (ObservableCollection<object>)e.NewValue;
        }
        
        /// <summary>

        /// Identifies the SelectedListLabel dependency property.

        /// </summary>

        public static readonly DependencyProperty SelectedListLabelProperty =

            DependencyProperty.Register("SelectedListLabel",

            typeof(string),

            typeof(DualListExchange),

            null);


        /// <summary>

        /// Gets or sets the selected list label.

        /// </summary>

        /// <value>
        /// The selected list label.
        /// </value>

        public string SelectedListLabel
        {

            get { return (string)GetValue(SelectedListLabelProperty); }

            set { SetValue(SelectedListLabelProperty, value); }

        }

        /// <summary>

        /// Identifies the MultiSelectItems dependency property.

        /// </summary>

        public static readonly DependencyProperty MultiSelectItemsProperty =

            DependencyProperty.Register("MultiSelectItems", typeof(bool),

            typeof(DualListExchange), null);


        /// <summary>

        /// Gets or sets a value indicating whether to multi select items.

        /// </summary>

        /// <value>
        /// <c>true</c> if multi select items; otherwise, <c>false</c>.
        /// </value>

        public bool MultiSelectItems
        {

            get { return (bool)GetValue(MultiSelectItemsProperty); }

            set { SetValue(MultiSelectItemsProperty, value); }

        }

        /// <summary>
        /// Moves the rows highlighted in the Available grid into SelectedItems and removes them
        /// from AvailableItems. It does nothing when no rows are highlighted.
        /// </summary>
        private void SelectButton_Click(object sender, RoutedEventArgs e)
        {

            DualListExchange dualList = GetParentControl(sender);

            if (dualList.IsNotNull())
            {

                DataGrid availableGrid = (DataGrid)dualList.GetTemplateChild("AvailableGrid");

                DataGrid selectedGrid = (DataGrid)dualList.GetTemplateChild("SelectedGrid");

                IList availableItems = availableGrid.SelectedItems;

                if (availableItems.IsNotNull() && availableItems.Count > 0)
                {

                    // The highlighted rows are first copied into a separate list. Removing items
                    // from AvailableItems changes the grid's SelectedItems, so removing while
                    // enumerating that list would break the loop.
                    IList selectableItems = new ObjectCollection();

                    foreach (object rAvailableItem in availableItems)
                    {

                        
                        // An item already present in SelectedItems is not added twice, but it is
                        // still removed from the available list below.
                        if (!SelectedItems.Contains(rAvailableItem))
                        {
                            SelectedItems.Add(rAvailableItem);

                        }

                        selectableItems.Add(rAvailableItem);

                    }

                    // With live scrolling, the grid is asked to check for another page, using the
                    // new selected count, before rows are removed from the available list.
                    if(AvailableDataGrid.LiveScrolling)
                    {
                        AvailableDataGrid.CheckForNewPage(SelectedItems.Count);
                    }
                    foreach (object rSelectableItem in selectableItems)
                    {
                        AvailableItems.Remove(rSelectableItem);
                    }
                }
            }
        }

        /// <summary>
        /// Identifies the IsEnabled dependency property.
        /// </summary>
        public static readonly DependencyProperty IsEnabledProperty =
            DependencyProperty.Register(
                 "IsEnabled",
                 typeof(bool),
                 typeof(DualListExchange),new PropertyMetadata(true, new PropertyChangedCallback(OnDualListIsEnabledChanged)));

        /// <summary>
        /// Gets a value indicating whether to this Dual List is enabled.
        /// </summary>
        /// <value>
        /// <c>true</c> if enabled; otherwise, <c>false</c>.
        /// </value>
        public bool IsEnabled
        {
            get
            {
                return (bool)GetValue(IsEnabledProperty);
            }
            set
            {
                SetValue(IsEnabledProperty, value);
            }
        }

        /// <summary>
        ///  Gets fired when the value for the IsEnabled property changes.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.DependencyPropertyChangedEventArgs"/> instance containing the event data.</param>
        static void OnDualListIsEnabledChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            
            DualListExchange dualList = (DualListExchange)sender;
            
            if (dualList == null)
            {
                return;
            }

            bool isEnabled = (bool)e.NewValue;

            SetButtonEnabledState(dualList, isEnabled);
        }

        /// <summary>
        /// Sets the enabled state of the select and de select buttons.
        /// </summary>
        /// <param name="dualList">The dual list.</param>
        /// <param name="isEnabled">if set to <c>true</c> [is enabled].</param>
        static void SetButtonEnabledState(DualListExchange dualList, bool isEnabled)
        {
            if (dualList.SelectButton != null)
            {
                dualList.SelectButton.IsEnabled = isEnabled;
            }

            if (dualList.DeselectButton != null)
            {
                dualList.DeselectButton.IsEnabled = isEnabled;
            }

            if (dualList.MoveUpButton != null)
            {
                dualList.MoveUpButton.IsEnabled = isEnabled;
            }

            if (dualList.MoveDownButton != null)
            {
                dualList.MoveDownButton.IsEnabled = isEnabled;
            }
        }

        /// <summary>
        /// Moves the rows highlighted in the Selected grid back to AvailableItems. It does not
        /// check for duplicates already present in AvailableItems.
        /// </summary>
        private void DeselectButton_Click(object sender, RoutedEventArgs e)
        {

            DualListExchange dualList = GetParentControl(sender);

            if (dualList.IsNotNull())
            {

                DataGrid selectedGrid = (DataGrid)dualList.GetTemplateChild("SelectedGrid");

                IList selectedItems = selectedGrid.SelectedItems;

                if (selectedItems.IsNotNull() && selectedItems.Count > 0)
                {

                    // The rows are copied first because removing from SelectedItems changes the
                    // grid's selection while it is being enumerated.
                    IList deselectableItems = new ObjectCollection();

                    foreach (object rSelectedItem in selectedItems)
                    {
                        AvailableItems.Add(rSelectedItem);

                        deselectableItems.Add(rSelectedItem);

                    }

                    foreach (object rDeselectableItem in deselectableItems)
                    {
                        SelectedItems.Remove(rDeselectableItem);

                    }
                    // Re-filtering makes returned rows obey the active filter. Live scrolling is
                    // switched off around the call and then restored from the
                    // AvailableLiveScrolling property, not from the grid's previous value.
                    if (AvailableShowFilter)
                    {
                        bool liveScroll = AvailableLiveScrolling;
                        AvailableDataGrid.LiveScrolling = false;
                        AvailableDataGrid.ApplyFilter(AvailableDataGrid);
                        AvailableDataGrid.LiveScrolling = liveScroll;
                    }

                }

            }

        }

        /// <summary>
        /// Shifts the highlighted rows of the Selected grid one place up or down. Nothing happens
        /// when no rows are highlighted, or when every row is highlighted, since moving all rows
        /// together would change nothing.
        /// </summary>
        private void MoveRows_Click(object sender, RoutedEventArgs e)
        {

            DualListExchange dualList = GetParentControl(sender);

            if (dualList.IsNotNull())
            {

                DataGrid selectedGrid = (DataGrid)dualList.GetTemplateChild("SelectedGrid");

                IList selectedItems = selectedGrid.SelectedItems;

                if (selectedItems.IsNotNull() && selectedItems.Count > 0 && selectedItems.Count < SelectedItems.Count)
                {

                    // Each entry holds the position in SelectedItems of one highlighted row, in
                    // the order the grid reports its selection. Equals is used, so with duplicate
                    // items the first equal position wins.
                    int[] indexArray = new int[selectedItems.Count];

                    int i = 0;


                    foreach (object item in selectedItems)
                    {

                        int j = 0;

                        foreach (object rItem in SelectedItems)
                        {

                            if (item.Equals(rItem))
                            {
                                indexArray[i] = j;

                                break;

                            }

                            j++;
                        }

                        i++;

                    }

                    // The move goes ahead only when it stays inside the list. A Down move needs
                    // the largest recorded index below Count - 1; an Up move needs the smallest
                    // recorded index above 0.
                    if (CheckBoundaries(sender, indexArray))
                    {

                         // The new order is built in a fixed-size array. Moved items are put at
                         // index ± 1 first, and the free slots are then filled with the remaining
                         // items in their old order. Example: A,B,C,D with C moved up gives slot 1
                         // = C, then A,B,D fill slots 0,2,3, which yields A,C,B,D.
                         object[] rearrangedList = new object[SelectedItems.Count];

                                IList itemsToRemove = new ObjectCollection();

                                foreach (int index in indexArray)
                                {
                                    
                                    object itemAtIndex = GetSelectedItem(index);

                                    MoveSelectedItem(sender, rearrangedList, index, itemAtIndex);
                                    itemsToRemove.Add(itemAtIndex);
                                }

                                foreach (object rItem in itemsToRemove)
                                {
                                    SelectedItems.Remove(rItem);

                                }

                                foreach (object rItem in SelectedItems)
                                {
                                    for (int position = 0; position < rearrangedList.Length; position++)
                                    {
                                        if (!rearrangedList[position].HasValue())
                                        {
                                            rearrangedList[position] = rItem;

                                            break;

                                        }
                                    }

                                }

                                ObservableCollection<object> newList = new ObservableCollection<object>();
                                foreach (object item in rearrangedList)
                                {
                                    newList.Add(item);
                                }

                                // Assigning a new collection, rather than reordering in place,
                                // raises OnSelectedItemsPropertyChanged, which rewraps it for the
                                // grid.
                                SelectedItems = newList;

                                // Only the first moved row is reselected, at its new position.
                                if (((ImageButton)sender).Name == "MoveDownButton")
                                {
                                    selectedGrid.SelectedIndex = indexArray[0] + 1;
                                }
                                else
                                {
                                    selectedGrid.SelectedIndex = indexArray[0] - 1;
                                }
                    }
                }
            }

        }

        /// <summary>
        /// Walks up the visual tree from the clicked element to the nearest DualListExchange
        /// ancestor. It returns null if there is none.
        /// </summary>
        private DualListExchange GetParentControl(object child)
        {

            DualListExchange dualList = null;
                       FrameworkElement ctrl = child as FrameworkElement;

            while (ctrl != null && dualList == null)
                {
               
                    object parent = VisualTreeHelper.GetParent(ctrl);
 

                    if (parent is DualListExchange)
                    {
                        dualList = parent as DualListExchange;
                    }
                    else
                    {
                        ctrl = parent as FrameworkElement;
                    }


                }

            return dualList;

        }

        private object GetSelectedItem(int index)
        {

            object selectedItem = null;

            int i = 0;

            foreach (object rItem in SelectedItems)
            {
                if (index == i)
                {

                    selectedItem = rItem;

                    break;
                }

                i++;

            }

            return selectedItem;

        }

        /// <summary>
        /// Height is NaN when it is not set, so the test fails and 50 is used. Example: Height 300
        /// gives 285; Height 30 gives 50, because 15 is not greater than 15.
        /// </summary>
        private int GridHeight
        {
            get
            {
                int rtnGridHeight = 50;
               
                if (Height - 15 > 15)
                {
                    int thisGridHeight = (int)(Height - 15);
                
                    return thisGridHeight;
                }
                return rtnGridHeight;
            }
        }

        /// <summary>
        /// Any sender other than the two move buttons yields false, so no move happens.
        /// </summary>
        private bool CheckBoundaries(object sender, int[] selectedIndexes)
        {
            bool rtnResult = false;

            if (((ImageButton)sender).Name == "MoveDownButton")
            {
                if (selectedIndexes.Max() < SelectedItems.Count - 1)
                {
                    rtnResult = true;
                }

            }
            else if (((ImageButton)sender).Name == "MoveUpButton")
            {
                if (selectedIndexes.Min() > 0)
                {
                    rtnResult = true;
                }
            }
            return rtnResult;
        }

        /// <summary>
        /// Places the item one slot below or above its old position. CheckBoundaries must pass
        /// first, or the index falls outside the array.
        /// </summary>
        private void MoveSelectedItem(object sender, object[] newItemList, int index, object itemToAdd)
        {

            if (((ImageButton)sender).Name == "MoveDownButton")
            {
      
                newItemList[index + 1] = itemToAdd;
            }
            else if (((ImageButton)sender).Name == "MoveUpButton")
            {
               
                newItemList[index - 1] = itemToAdd;
            }

        }

        /// <summary>
        /// Gets or sets a value indicating whether the Selected filter will show..
        /// </summary>
        /// <value><c>true</c> if Selected filter will show; otherwise, <c>false</c>.</value>
        public bool SelectedShowFilter
        {
            get
            {
                return (bool)GetValue(SelectedShowFilterProperty);
            }
            set
            {
                SetValue(SelectedShowFilterProperty, value);
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether the Available filter will show..
        /// </summary>
        /// <value><c>true</c> if Available filter will show; otherwise, <c>false</c>.</value>
        public bool AvailableShowFilter
        {
            get
            {
                return (bool)GetValue(AvailableShowFilterProperty);
            }
            set
            {
                SetValue(AvailableShowFilterProperty, value);
            }
        }
        /// <summary>
        /// Identifies the AvailableLoadDataCommand dependency property.
        /// </summary>
        public static DependencyProperty AvailableLoadDataCommandProperty = DependencyProperty.Register(
            "AvailableLoadDataCommand",
            typeof(ICommand),
            typeof(DualListExchange), new PropertyMetadata(null));
        /// <summary>
        /// Gets or sets the command to use for actually loading the data in the grid.
        /// </summary>
        /// <value>The command.</value>
        public ICommand AvailableLoadDataCommand
        {
            get
            {
                return GetValue(AvailableLoadDataCommandProperty) as ICommand;
            }
            set
            {
                SetValue(AvailableLoadDataCommandProperty, value);
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether this instance is live scrolling.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is live scrolling; otherwise, <c>false</c>.
        /// </value>
        public bool AvailableLiveScrolling
        {
            get
            {
                return (bool)GetValue(AvailableLiveScrollingProperty);
            }
            set
            {
                SetValue(AvailableLiveScrollingProperty, value);
            }
        }

        /// <summary>
        /// Identifies the PageSize dependency property.
        /// </summary>
        public static readonly DependencyProperty AvailablePageSizeProperty = DependencyProperty.Register(
            "AvailablePageSize",
            typeof(int),
            typeof(DualListExchange),
            new PropertyMetadata(50, OnAvailablePageSizeChanged));

        /// <summary>
        /// Gets or sets the size of the page.
        /// </summary>
        /// <value>The size of the page.</value>
        public int AvailablePageSize
        {
            get
            {
                return (int)GetValue(AvailablePageSizeProperty);
            }
            set
            {
                SetValue(AvailablePageSizeProperty, value);
            }
        }

        /// <summary>
        /// Handles the available <c>PageSizeProperty</c> value changed event on a given <see cref="DataGrid"/>.
        /// </summary>
        /// <param name="d">The d.</param>
        /// <param name="e">The <see cref="System.Windows.DependencyPropertyChangedEventArgs"/> instance containing the event data.</param>
        public static void OnAvailablePageSizeChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var grid = (DualListExchange)d;
            if (grid.AvailableDataGrid != null)
            {
                grid.AvailableDataGrid.PageSize = (int)e.NewValue;
            }
        }

        /// <summary>
        /// Identifies the TotalCount dependency property.
        /// </summary>
        public static readonly DependencyProperty AvailableTotalCountProperty = DependencyProperty.Register(
            "AvailableTotalCount",
            typeof(int),
            typeof(DualListExchange),
            new PropertyMetadata(0, OnAvailableTotalCountChanged));
        
        /// <summary>
        /// Gets or sets the total number of rows on the DataGrid.
        /// </summary>
        /// <value>The total number of rows on the DataGrid.</value>
        public int AvailableTotalCount
        {
            get
            {
                return (int)GetValue(AvailableTotalCountProperty);
            }
            set
            {
                SetValue(AvailableTotalCountProperty, value);
            }
        }

        /// <summary>
        /// Handles the available <c>TotalCount</c> value changed event on a given <see cref="DataGrid"/>.
        /// </summary>
        /// <param name="d">The d.</param>
        /// <param name="e">The <see cref="System.Windows.DependencyPropertyChangedEventArgs"/> instance containing the event data.</param>
        public static void OnAvailableTotalCountChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var grid = (DualListExchange)d;
            if (grid.AvailableDataGrid != null)
            {
                grid.AvailableDataGrid.TotalCount = (int)e.NewValue;
            }
        }

        public bool AvailableIsEditable
        {
            get
            {
                return (bool)GetValue(AvailableIsEditableProperty);
            }
            set
            {
                SetValue(AvailableIsEditableProperty, value);
            }
        }

        public bool SelectedIsEditable
        {
            get
            {
                return (bool)GetValue(SelectedIsEditableProperty);
            }
            set
            {
                SetValue(SelectedIsEditableProperty, value);
            }
        }
        #endregion
    }
}
