/*
 * A control that places its NavMenuItem list into the template's NavigationItemsPanel stack panel
 * and keeps at most one of them checked. Checking an item makes it the selected one, which
 * unchecks the previous selection. Closing the assigned containing popup unchecks the selected
 * item and clears the selection. Items must be in NavMenuItems before the template is applied,
 * since they are wired up and moved into the panel only then.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace Dorveren.Common.Navigation
{

    [TemplatePart(Name = NavItemsPanelName, Type = typeof(StackPanel))]
    [DesignTimeVisible(false)]
    public class NavMenuContainer : Control
    {
        private const string NavItemsPanelName = "NavigationItemsPanel";

        private StackPanel navItemsPanel;
        private NavMenuItem selectedNavItem;
        private List<NavMenuItem> navMenuItems;
        private Popup containingPopup;

        public NavMenuContainer()
            : base()
        {
            this.DefaultStyleKey = typeof(NavMenuContainer);
        }

        /// <summary>
        /// Setting a different item unchecks the old one first: checking B while A is selected sets
        /// A.IsChecked to false, and then B becomes the selection. Setting null unchecks the
        /// current item.
        /// </summary>
        private NavMenuItem SelectedNavItem
        {
            get
            {
                return this.selectedNavItem;
            }
            set
            {
                if (this.selectedNavItem != null && this.selectedNavItem != value)
                {
                    this.selectedNavItem.IsChecked = false;
                }
                this.selectedNavItem = value;
            }
        }

        public Popup ContainingPopup
        {
            get
            {
                return this.containingPopup;
            }
            set
            {
                this.containingPopup = value;
                // The value must be non-null, because a Closed handler is attached to it right
                // away; each set attaches another handler.
                this.containingPopup.Closed += new EventHandler(ContainingPopup_Closed);
            }
        }

        public List<NavMenuItem> NavMenuItems
        {
            get
            {
                // The list is created on first access, so callers can add items without ever
                // assigning a list.
                if (this.navMenuItems == null)
                {
                    this.navMenuItems = new List<NavMenuItem>();
                }
                return this.navMenuItems;
            }
        }


        void ContainingPopup_Closed(object sender, EventArgs e)
        {
            //Deselect the currently selected nav menu item
            if (this.SelectedNavItem != null)
            {
                this.SelectedNavItem = null;
            }
        }

        private void NavItemChecked(object sender, RoutedEventArgs e)
        {
            this.SelectedNavItem = sender as NavMenuItem;
        }

        public override void OnApplyTemplate()
        {
            this.navItemsPanel = this.GetTemplateChild(NavItemsPanelName) as StackPanel;
            if (this.navItemsPanel != null)
            {
                // Items are wired up here rather than when they are added, so an item takes part
                // in selection only once it has been placed in the panel.
                foreach (NavMenuItem navItem in NavMenuItems)
                {
                    navItem.Checked += new RoutedEventHandler(NavItemChecked);
                    this.navItemsPanel.Children.Add(navItem);
                }
            }
        }
    }
}
