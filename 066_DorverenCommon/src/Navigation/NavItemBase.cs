/*
 * Base toggle button for navigation items, which may carry a collection of NavMenuItem children
 * set in markup as content. Hovering checks the button, and unchecking it closes its SubMenuPopup
 * if that popup is open. HasSubMenu tracks whether the child collection is non-empty; it is
 * recomputed when the collection is replaced and when the template is applied. The popup, parent
 * container and nav bar are plain properties that other code assigns.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Markup;

namespace Dorveren.Common.Navigation
{
    /// <summary>
    /// Base class for Navigation item buttons
    /// i.e. NavBar and NavMenu
    /// </summary>
    [ContentProperty("NavMenuItems")]
    [DesignTimeVisible(false)]
    public class NavItemBase : ToggleButton
    {
        #region DependencyProperty

        public static readonly DependencyProperty HasSubMenuProperty = DependencyProperty.Register("HasSubMenu", typeof(bool), typeof(NavItemBase), new PropertyMetadata(false));

        public static readonly DependencyProperty NavMenuItemsProperty = DependencyProperty.Register(
            "NavMenuItems",
            typeof(ObservableCollection<NavMenuItem>),
            typeof(NavItemBase),
            new PropertyMetadata(OnNavMenuItemsPropertyChanged));

        #endregion

        #region Constructor

        public NavItemBase()
            : base()
        {
            this.MouseEnter += new MouseEventHandler(NavItemBase_MouseEnter);
            this.Unchecked += new RoutedEventHandler(NavItemBase_Unchecked); 
            // Each instance gets its own collection, so items added in markup are never shared
            // across buttons; this assignment also runs the change callback, setting HasSubMenu
            // false and IsSubMenuChanged true.
            this.NavMenuItems = new ObservableCollection<NavMenuItem>();
        }

        #endregion

        #region Event Delegates
        private void NavItemBase_MouseEnter(object sender, MouseEventArgs e)
        {

            //Get the position of this control relative to the root visual
            Point pt;
            try
            {
                // Passing null transforms to the root visual; the call throws when the element is
                // not in the visual tree, and in that case the hover is ignored.
                pt = this.TransformToVisual(null).Transform(new Point(0, 0));
            }
            catch (Exception)
            {
                return;
            }

            //Check for null or zero, To avoid this control is not rendered properly and the popup windows dispalys at wrong place.
            if (pt.X == 0 && pt.Y == 0)
            {
                this.IsChecked = false;
                return;
            }

            this.IsChecked = true;

        }

        private void NavItemBase_Unchecked(object sender, RoutedEventArgs e)
        {
            if (this.SubMenuPopup != null && this.SubMenuPopup.IsOpen)
            {
                this.SubMenuPopup.IsOpen = false;
            }
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Set to true whenever the NavMenuItems collection is replaced; nothing in this class
        /// resets it.
        /// </summary>
        public bool IsSubMenuChanged { get; set; }

        public Popup SubMenuPopup { get; set; }

        public NavMenuContainer ParentContainer { get; set; }

        public AppNavBar ParentNavBar { get; set; }

        public bool HasSubMenu
        {
            get
            {
                return (bool)GetValue(HasSubMenuProperty);
            }
            set
            {
                SetValue(HasSubMenuProperty, value);
            }
        }

        public ObservableCollection<NavMenuItem> NavMenuItems
        {
            get
            {
                return (ObservableCollection<NavMenuItem>)GetValue(NavMenuItemsProperty);

            }
            set
            {
                SetValue(NavMenuItemsProperty, value);
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// This fires only when the collection object itself is replaced, not when items are added
        /// or removed. Items added after construction therefore update HasSubMenu only when
        /// OnApplyTemplate runs the check again.
        /// </summary>
        private static void OnNavMenuItemsPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            NavItemBase navHeader = d as NavItemBase;
            navHeader.CheckForSubItems(navHeader);
            navHeader.IsSubMenuChanged = true;
        }

        #endregion

        #region Protected Methods

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            this.CheckForSubItems(this);
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// For example, two items give true, while an empty or null collection gives false.
        /// </summary>
        private void CheckForSubItems(NavItemBase navItemBase)
        {
            if (navItemBase.NavMenuItems != null && navItemBase.NavMenuItems.Count > 0)
            {
                navItemBase.HasSubMenu = true;
            }
            else
            {
                navItemBase.HasSubMenu = false;
            }
        }
        #endregion
    }
}
