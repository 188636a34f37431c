namespace Dorveren.Common.Controls
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using Dorveren.Common.Helpers;

    /// <summary>
    /// Extension of the TreeViewItem
    /// </summary>
    [TemplatePart(Name = TreeTrashIcon, Type = typeof(Grid))]
    [TemplatePart(Name = TreeErrorIcon, Type = typeof(Grid))]
    [TemplatePart(Name = TreeBulletIcon, Type = typeof(Grid))]
    [TemplatePart(Name = TreeEmptyNodeIcon, Type = typeof(Grid))]
    [TemplatePart(Name = TreeFolderOpenIcon, Type = typeof(Grid))]
    [TemplatePart(Name = TreeFolderClosedIcon, Type = typeof(Grid))]
    public class TreeViewItem : System.Windows.Controls.TreeViewItem
    {
        /// <summary>
        /// Tree error icon constant
        /// </summary>
        private const string TreeErrorIcon = "tree_icon_Error";

        /// <summary>
        /// Tree folder open icon constant
        /// </summary>
        private const string TreeFolderOpenIcon = "tree_icon_Folder_open";

        /// <summary>
        /// Tree folder closed icon constant
        /// </summary>
        private const string TreeFolderClosedIcon = "tree_icon_Folder_closed";

        /// <summary>
        /// Tree empty node icon constant
        /// </summary>
        private const string TreeEmptyNodeIcon = "tree_icon_EmptyNode";

        /// <summary>
        /// Tree bullet icon constant
        /// </summary>
        private const string TreeBulletIcon = "tree_icon_Bullet";

        /// <summary>
        /// Tree trash icon constant
        /// </summary>
        private const string TreeTrashIcon = "tree_icon_Trash"; 

        /// <summary>
        /// Tree Error icon
        /// </summary>
        private Image treeErrorIcon;

        /// <summary>
        /// Tree Folder Open icon
        /// </summary>
        private Image treeFolderOpenIcon;

        /// <summary>
        /// Tree Folder Closed icon
        /// </summary>
        private Image treeFolderClosedIcon;

        /// <summary>
        /// Tree Empty node icon
        /// </summary>
        private Image treeEmptyNodeIcon;

        /// <summary>
        /// Tree Bullet icon
        /// </summary>
        private Image treeBulletIcon;

        /// <summary>
        /// Tree trash icon
        /// </summary>
        private Image treeFolderTrashIcon; 

        /// <summary>
        /// The parent tree view
        /// </summary>
        private TreeView parentTreeView;

        /// <summary>
        /// IsLevelOne variable
        /// </summary>
        private bool isLevelOne;
        
        /// <summary>
        /// Icon property
        /// </summary>
        public static readonly DependencyProperty IconProperty = DependencyProperty.Register(
            "Icon", typeof(TreeViewItemIconEnum), typeof(TreeViewItem), new PropertyMetadata(OnIconPropertyChanged));

        /// <summary>
        /// Initializes a new instance of the <c>TreeViewItem</c> class.
        /// </summary>
        public TreeViewItem()
        {
            // Uses this derived type as the style key, so the control's default template must
            // supply the named icon images for OnApplyTemplate to find.
            this.DefaultStyleKey = typeof(TreeViewItem);  
        }

        /// <summary>
        /// Gets or sets the parent tree view
        /// </summary>
        public TreeView ParentTreeView
        {
            get
            {
                return this.parentTreeView;
            }

            set
            {
                // The checkbox visibility and line opacity depend on the parent tree, so they are
                // refreshed whenever the parent changes, including when it is cleared to null.
                this.parentTreeView = value;
                this.UpdateVisualProperties();
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is focus.
        /// </summary>
        /// <remarks>
        /// True, if the tree view item should have the focus. Otherwise, false.
        /// </remarks>
        public bool IsFocus { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is level one.
        /// </summary>
        /// <value><c>true</c> if this instance is level one; otherwise, false.</value>
        public bool IsLevelOne
        {
            get
            {
                return this.isLevelOne;
            }

            set
            {
                this.isLevelOne = value;
                // Only nested items get the small indent. Setting the flag back to true leaves any
                // earlier margin in place.
                if (!this.isLevelOne)
                {
                    // Left 3 and top 1, with right and bottom 0, offsets child rows from their
                    // parent row.
                    this.Margin = new Thickness(3, 1, 0, 0);
                }
            }
        }

        /// <summary>
        /// Check Box Visibility From Tree 
        /// </summary>
        private Visibility CheckboxVisibilityFromTree
        {
            get
            {
                // With no parent tree, checkboxes stay hidden, which matches the Collapsed default
                // of CheckboxVisibilityProperty.
                if (this.ParentTreeView == null || !this.ParentTreeView.EnableCheckboxes)
                {
                    return Visibility.Collapsed;
                }

                return Visibility.Visible;
            }
        }

        /// <summary>
        /// Connecting Lines Opacity From Tree
        /// </summary>
        private double ConnectingLinesOpacityFromTree
        {
            get
            {
                // With no parent tree, lines are fully transparent (0) rather than hidden, so the
                // layout keeps the same size either way.
                if (this.ParentTreeView == null || !this.ParentTreeView.ShowConnectingLines)
                {
                    return 0d;
                }

                return 1d;
            }
        }

        /// <summary>
        /// Identifies the ConnectingLinesOpacity dependency property.
        /// </summary>
        /// <value>
        /// ConnectingLinesOpacity dependency property.
        /// </value>
        public static readonly DependencyProperty ConnectingLinesOpacityProperty = DependencyProperty.Register("ConnectingLinesOpacity", typeof(double), typeof(TreeViewItem), new PropertyMetadata(0.0));

        /// <summary>
        /// Gets or sets the opacity of the ConnectingLines of this instance's ParentTreeView controller.
        /// </summary>
        /// <value>The connecting lines opacity.</value>
        public double ConnectingLinesOpacity
        {
            get
            {
                return (double)this.GetValue(ConnectingLinesOpacityProperty);
            }

            set
            {
                this.SetValue(ConnectingLinesOpacityProperty, value);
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

            // The parts are declared as Grid in TemplatePart but read here with "as Image". A part
            // of any other type, or a missing part, leaves the field null, and DisplayTreeIcon
            // then skips it.
            this.treeErrorIcon = this.GetTemplateChild(TreeErrorIcon) as Image;
            this.treeFolderOpenIcon = this.GetTemplateChild(TreeFolderOpenIcon) as Image;
            this.treeFolderClosedIcon = this.GetTemplateChild(TreeFolderClosedIcon) as Image;
            this.treeEmptyNodeIcon = this.GetTemplateChild(TreeEmptyNodeIcon) as Image;
            this.treeBulletIcon = this.GetTemplateChild(TreeBulletIcon) as Image;
            this.treeFolderTrashIcon = this.GetTemplateChild(TreeTrashIcon) as Image;

            // Focus is requested only here, once the template exists. Setting IsFocus after the
            // template has been applied has no effect until the template is applied again.
            if (this.IsFocus)
            {
                this.Focus();
            }

            // The icon change callback can run before the template is applied, while every icon
            // field is still null and nothing can be shown. This call makes the chosen icon
            // visible once the parts exist. NoIcon is skipped, so template defaults stay as they
            // are.
            if (!this.Icon.Equals(TreeViewItemIconEnum.NoIcon))
            {
                this.DisplayTreeIcon();
            }
        }

        /// <summary>
        /// Gets or sets the icon.
        /// </summary>
        /// <value>The icon.</value>
        public TreeViewItemIconEnum Icon
        {
            get
            {
                // IconProperty is a static field, so the name "Icon" is registered once for this
                // owner type and shared by every item.
                return (TreeViewItemIconEnum)this.GetValue(IconProperty);
            }

            set
            {                
                this.SetValue(IconProperty, value);
            }
        }

        /// <summary>
        /// On icon property changed callback method
        /// </summary>
        /// <param name="d">The dependency object.</param>
        /// <param name="e">The event args</param>
        private static void OnIconPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // The callback only runs for this type, so d is always a TreeViewItem here.
            TreeViewItem treeViewItem = d as TreeViewItem;
            treeViewItem.DisplayTreeIcon();
        }

        /// <summary>
        /// Determines which grid will display
        /// </summary>
        /// <returns>The tree view item icon grid to be displayed.</returns>
        private Image GetCurrentIconGrid()
        {
            // Maps each enum value to its template image. NoIcon and any value not listed return
            // null, and DisplayTreeIcon then hides every icon.
            switch (this.Icon)
            {
                case TreeViewItemIconEnum.Bullet:
                    return this.treeBulletIcon;

                case TreeViewItemIconEnum.EmptyNode:
                    return this.treeEmptyNodeIcon;

                case TreeViewItemIconEnum.Error:
                    return this.treeErrorIcon;

                case TreeViewItemIconEnum.FolderClosed:
                    return this.treeFolderClosedIcon;

                case TreeViewItemIconEnum.FolderOpen:
                    return this.treeFolderOpenIcon;

                case TreeViewItemIconEnum.Trash:
                    return this.treeFolderTrashIcon;

                default:
                    return null;
            }
        }

        /// <summary>
        /// Sets the visibility of the icons
        /// </summary>
        private void DisplayTreeIcon()
        {
            // Get the current icon grid to be displayed
            Image currentIconGrid = this.GetCurrentIconGrid();

            // Show the current icon grid
            if (currentIconGrid != null)
            {
                // The chosen icon is shown first and the others are collapsed after, so at most
                // one icon is visible at a time. Equals skips the chosen icon so it is not
                // collapsed again.
                currentIconGrid.Visibility = Visibility.Visible;
            }
                        
            // Hide/show the other icons based from the selection
            if (this.treeErrorIcon != null && !this.treeErrorIcon.Equals(currentIconGrid))
            {
                this.treeErrorIcon.Visibility = Visibility.Collapsed;
            }

            if (this.treeFolderOpenIcon != null && !this.treeFolderOpenIcon.Equals(currentIconGrid))
            {
                this.treeFolderOpenIcon.Visibility = Visibility.Collapsed;
            }

            if (this.treeFolderClosedIcon != null && !this.treeFolderClosedIcon.Equals(currentIconGrid))
            {
                this.treeFolderClosedIcon.Visibility = Visibility.Collapsed;
            }

            if (this.treeEmptyNodeIcon != null && !this.treeEmptyNodeIcon.Equals(currentIconGrid))
            {
                this.treeEmptyNodeIcon.Visibility = Visibility.Collapsed;
            }

            if (this.treeBulletIcon != null && !this.treeBulletIcon.Equals(currentIconGrid))
            {
                this.treeBulletIcon.Visibility = Visibility.Collapsed;
            }

            if (this.treeFolderTrashIcon != null && !this.treeFolderTrashIcon.Equals(currentIconGrid))
            {
                this.treeFolderTrashIcon.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Identifies the CheckboxVisibility dependency property.
        /// </summary>
        /// <value>CheckboxVisibility dependency property.</value>
        public static readonly DependencyProperty CheckboxVisibilityProperty = DependencyProperty.Register("CheckboxVisibilityProperty", typeof(Visibility), typeof(TreeViewItem), new PropertyMetadata(Visibility.Collapsed));

        /// <summary>
        /// Gets or sets the CheckboxVisibility of the CheckBox for this instance's ParentTreeView controller.
        /// </summary>
        /// <value>The checkbox visibility.</value>
        public Visibility CheckboxVisibility
        {
            get
            {
                return (Visibility)this.GetValue(CheckboxVisibilityProperty);
            }

            set
            {
                this.SetValue(CheckboxVisibilityProperty, value);
            }
        }

        /// <summary>
        /// Updates the visual properties.
        /// </summary>
        /// <remarks>This method is used to force a properly update of the visual settings based on
        /// the current state of the ParentTreeView.</remarks>
        public void UpdateVisualProperties()
        {
            // Copies the parent tree's current settings into this item's properties, which the
            // template binds to. TreeView calls this for every generated item when the settings
            // change.
            this.CheckboxVisibility = this.CheckboxVisibilityFromTree;
            this.ConnectingLinesOpacity = this.ConnectingLinesOpacityFromTree;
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
            // Child containers inherit the root tree reference, so events from every depth reach
            // the same TreeView. Setting it also applies the tree's visual settings at once.
            treeViewItem.ParentTreeView = this.ParentTreeView;
            // Marks the item as nested, which sets the child margin.
            treeViewItem.IsLevelOne = false;

            base.PrepareContainerForItemOverride(element, item);

            // IsFocus must be set before the template is applied to take effect. Items that are
            // not HierarchicalItem keep their current IsFocus value.
            if (item is HierarchicalItem)
            {
                HierarchicalItem hItem = item as HierarchicalItem;
                
                if (hItem.IsFocus)
                {
                    treeViewItem.IsFocus = true;
                }
                else
                {
                    treeViewItem.IsFocus = false;
                }
            }
        }

        /// <summary>
        /// When overridden in a derived class, is invoked when the <see cref="P:System.Windows.Controls.TreeViewItem.IsExpanded"/>
        ///  property becomes true.
        /// </summary>
        /// <param name="e">The <see cref="T:System.Windows.RoutedEventArgs"/> object that contains event data.</param>
        protected override void OnExpanded(RoutedEventArgs e)
        {
            if (this.parentTreeView != null)
            {
                // ItemExpanded is raised before the base class expands the item, so handlers run
                // before the child containers are generated.
                this.parentTreeView.InvokeContainerExpanded(this, e);
            }

            base.OnExpanded(e);

            if (this.parentTreeView != null)
            {
                // After expanding, MouseLeftButtonUP is also raised with plain routed event args,
                // not mouse args. Handlers must not assume the args carry mouse data.
                this.parentTreeView.InvokeMouseLeftButtonUP(this, e);
            }
        }

        /// <summary>
        /// Called before the <see cref="E:System.Windows.Controls.TreeViewItem.Selected"/> event occurs.
        /// </summary>
        /// <param name="e">The data for the event.</param>
        protected override void OnSelected(RoutedEventArgs e)
        {
            if (this.parentTreeView != null)
            {
                // ItemClicked is raised from selection, not from a click, so selecting an item
                // from code also raises it.
                this.parentTreeView.InvokeContainerSelected(this, e);
            }

            base.OnSelected(e);
        }

        /// <summary>
        /// Called when the left mouse button is pressed while the mouse pointer is directly above this element.
        /// </summary>
        /// <param name="e">Event data for the event.</param>
        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            // The base runs first, so the tree's handlers see the item after its own default click
            // handling.
            base.OnMouseLeftButtonDown(e);

            if (this.parentTreeView != null)
            {
                this.parentTreeView.InvokeMouseLeftButtonDOWN(this, e);
            }
        }

        /// <summary>
        /// Called before the MouseLeftButtonUp event occurs.
        /// </summary>
        /// <param name="e">Event data for the event.</param>
        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonUp(e);

            if (this.parentTreeView != null)
            {
                this.parentTreeView.InvokeMouseLeftButtonUP(this, e);
            }
        }
    }
}
