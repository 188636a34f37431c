namespace Dorveren.Common.Controls
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;

    /// <summary>
    /// Extension of the TreeView control
    /// </summary>
    public class TreeView : System.Windows.Controls.TreeView
    {
        /// <summary>
        /// Identifies the ShowConnectingLines dependency property.
        /// </summary>
        /// <value>ShowConnectingLines dependency property.</value>
        public static readonly DependencyProperty ShowConnectingLinesProperty = DependencyProperty.Register("ShowConnectingLines", typeof(bool), typeof(TreeView), new PropertyMetadata(OnShowConnectingLinesPropertyChanged));

        /// <summary>
        /// Identifies the EnableCheckboxes dependency property.
        /// </summary>
        /// <value>EnableCheckboxes dependency property.</value>
        public static readonly DependencyProperty EnableCheckboxesProperty = DependencyProperty.Register("EnableCheckboxes", typeof(bool), typeof(TreeView), new PropertyMetadata(OnEnableCheckboxesPropertyChanged));

        /// <summary>
        /// Initializes a new instance of the <c>TreeView</c> class.
        /// </summary>
        public TreeView()
        {
            // Uses this derived type as the key that picks this control's default style.
            this.DefaultStyleKey = typeof(TreeView);
        }

        /// <summary>
        /// Occurs when an item is expanded.
        /// </summary>
        public event RoutedEventHandler ItemExpanded;

        /// <summary>
        /// Occurs when an item is clicked.
        /// </summary>
        public event RoutedEventHandler ItemClicked;

        /// <summary>
        /// Occurs when the left mouse button is released.
        /// </summary>
        public event RoutedEventHandler MouseLeftButtonUP;

        /// <summary>
        /// Occurs when the left mouse button was pushed.
        /// </summary>
        public event RoutedEventHandler MouseLeftButtonDOWN;

        /// <summary>
        /// Update the Visual Properties of all Tree Item Container and it's Child Item Container
        /// </summary>
        /// <param name="parentItemContainerGenerator">The parent item container generator.</param>
        /// <param name="treeViewItems">The tree view items.</param>
        private void UpdateTree(System.Windows.Controls.ItemContainerGenerator parentItemContainerGenerator, System.Windows.Controls.ItemCollection treeViewItems)
        {
            // Walks the tree depth first and updates each child before its parent. Only containers
            // that already exist are touched. Items that are generated later get their settings
            // when ParentTreeView is assigned.
            TreeViewItem tvi;

            // Recursively process child items
            foreach (object child in treeViewItems)
            {
                // The cast fails if a generated container is a base TreeViewItem rather than this
                // type.
                tvi = (TreeViewItem)parentItemContainerGenerator.ContainerFromItem(child);

                // If the tree has not been generated then exit the routine
                if (tvi == null)
                {
                    // Stops at the first item whose container has not been generated, so any later
                    // items in the same collection are skipped as well.
                    break;
                }

                // Update Visibility properties
                if (tvi.HasItems)
                {
                    this.UpdateTree(tvi.ItemContainerGenerator, tvi.Items);
                }

                tvi.UpdateVisualProperties();
            }
        }

        /// <summary>
        /// Property changed method
        /// </summary>
        /// <param name="d">The dependency object</param>
        /// <param name="e">Event arg</param>
        private static void OnShowConnectingLinesPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            TreeView treeView = d as TreeView;
            // Both settings share one full refresh, because each item reads both values from the
            // tree.
            treeView.UpdateTree(treeView.ItemContainerGenerator, treeView.Items);
        }

        /// <summary>
        /// Gets or sets a value indicating whether connecting lines are displayed.
        /// </summary>
        public bool ShowConnectingLines
        {
            get
            {
                return (bool)this.GetValue(ShowConnectingLinesProperty);
            }

            set
            {
                this.SetValue(ShowConnectingLinesProperty, value);
            }
        }

        /// <summary>
        /// Property changed method
        /// </summary>
        /// <param name="d">The dependency object</param>
        /// <param name="e">Event arg</param>
        private static void OnEnableCheckboxesPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            TreeView treeView = d as TreeView;
            treeView.UpdateTree(treeView.ItemContainerGenerator, treeView.Items);
        }

        /// <summary>
        /// Gets or sets a value indicating whether checkboxes are available to be displayed.
        /// </summary>
        public bool EnableCheckboxes
        {
            get
            {
                return (bool)this.GetValue(EnableCheckboxesProperty);
            }

            set
            {
                this.SetValue(EnableCheckboxesProperty, value);
            }
        }

        /// <summary>
        /// When overridden in a derived class, is invoked whenever application code or internal processes (such as a rebuilding layout pass) call
        /// <see cref="M:System.Windows.Controls.Control.ApplyTemplate"/>. In simplest terms, this means the method is
        /// called just before a UI element displays in an application. For more information, see Remarks.
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
        }

        /// <summary>
        /// Determines if the specified item is a TreeViewItem
        /// </summary>
        /// <param name="item">The item to check.</param>
        /// <returns>True, if the item is an instance of the TreeViewItem.</returns>
        protected override bool IsItemItsOwnContainerOverride(object item)
        {
            // Items that are already TreeViewItem instances are used directly. Any other data item
            // gets a generated container.
            return item is TreeViewItem;
        }

        /// <summary>
        /// Returns a TreeViewItem
        /// </summary>
        /// <returns>An instance of a returned TreeViewItem.</returns>
        protected override DependencyObject GetContainerForItemOverride()
        {
            return new TreeViewItem();
        }

        /// <summary>
        /// Prepares the container for item override method
        /// </summary>
        /// <param name="element">The contained element being prepared for the item</param>
        /// <param name="item">The item.</param>
        protected override void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            TreeViewItem treeViewItem = (TreeViewItem)element;
            // Top-level containers point to this tree and keep the default margin. Their own
            // children inherit this reference in TreeViewItem.PrepareContainerForItemOverride.
            treeViewItem.ParentTreeView = this;
            treeViewItem.IsLevelOne = true;
            base.PrepareContainerForItemOverride(element, item);
        }

        /// <summary>
        /// Invokes the container expanded.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        internal void InvokeContainerExpanded(object sender, RoutedEventArgs e)
        {
            // The handler is copied to a local first, so a handler removed on another thread
            // cannot make the null check pass and the call then fail. The other Invoke methods use
            // the same pattern.
            RoutedEventHandler eventHandler = this.ItemExpanded;

            if (eventHandler != null)
            {
                eventHandler(sender, e);
            }
        }

        /// <summary>
        /// Invokes the container selected.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        internal void InvokeContainerSelected(object sender, RoutedEventArgs e)
        {
            // Raised from OnSelected, so ItemClicked means that the selection changed.
            RoutedEventHandler eventHandler = this.ItemClicked;

            if (eventHandler != null)
            {
                eventHandler(sender, e);
            }
        }

        /// <summary>
        /// Invokes the mouse left button up.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        internal void InvokeMouseLeftButtonUP(object sender, RoutedEventArgs e)
        {
            // Also raised from OnExpanded, so the args may not be MouseButtonEventArgs.
            RoutedEventHandler eventHandler = this.MouseLeftButtonUP;

            if (eventHandler != null)
            {
                eventHandler(sender, e);
            }
        }

        /// <summary>
        /// Invokes the mouse left button down.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        internal void InvokeMouseLeftButtonDOWN(object sender, RoutedEventArgs e)
        {
            RoutedEventHandler eventHandler = this.MouseLeftButtonDOWN;

            if (eventHandler != null)
            {
                eventHandler(sender, e);
            }
        }
    }
}
