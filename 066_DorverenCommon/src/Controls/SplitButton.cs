/*
 * Button with a drop-down menu held by the template element SplitElement, which is either a toggle
 * button or a Grid. OnApplyTemplate finds that menu and wires its handlers. Checking the toggle or
 * pressing Up or Down calls OpenButtonMenu, the Opened handler moves the menu under the button,
 * and the Closed handler returns focus and unchecks the toggle.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Dorveren.Common.Controls
{
    [TemplatePart(Name = SplitElementName, Type = typeof(UIElement))]
    public class SplitButton : StandardButton
    {
        private const string SplitElementName = "SplitElement";

        private System.Windows.Controls.Primitives.ToggleButton splitElement;
        private System.Windows.Controls.Grid gridSplitElemnt; 
        private ContextMenu contextMenu;

        /// <summary>
        /// Exposes the observable list as a plain Collection; callers add menu items to it, and
        /// while it is empty the menu will not open.
        /// </summary>
        public System.Collections.ObjectModel.Collection<MenuItem> ButtonMenuItemsSource
        {
            get { return this.buttonMenuItemsSource; }
        }

        private ObservableCollection<MenuItem> buttonMenuItemsSource = new ObservableCollection<MenuItem>();

        public SplitButton()
        {
            DefaultStyleKey = typeof(SplitButton);
        }

        public override void OnApplyTemplate()
        {
            // Handlers from a previous template are removed first, so re-templating does not leave
            // them attached to old elements or run them twice.
            if (splitElement != null)
            {
                splitElement.Checked -= new RoutedEventHandler(this.OnSplitClick);
                this.splitElement = null;
            }

            if (contextMenu != null)
            {
                contextMenu.Opened -= new RoutedEventHandler(this.ContextMenu_Opened);
                contextMenu.Closed -= new RoutedEventHandler(this.ContextMenu_Closed);
                this.contextMenu = null;
            }

            base.OnApplyTemplate();

            this.splitElement = GetTemplateChild(SplitElementName) as System.Windows.Controls.Primitives.ToggleButton;
            if (splitElement != null)
            {
                splitElement.Checked += new RoutedEventHandler(this.OnSplitClick);
                if (splitElement != null)
                {
                    this.contextMenu = ContextMenuService.GetContextMenu(splitElement);
                }
                if (contextMenu != null)
                {
                    contextMenu.Opened += new RoutedEventHandler(this.ContextMenu_Opened);
                    contextMenu.Closed += new RoutedEventHandler(this.ContextMenu_Closed);
                }
            }
            else
            {
                // Grid path: no Checked handler is attached here, so of the paths in this class
                // only the Up and Down keys call OpenButtonMenu.
                this.gridSplitElemnt = GetTemplateChild(SplitElementName) as Grid;
                if (gridSplitElemnt != null)
                {
                    this.contextMenu = ContextMenuService.GetContextMenu(gridSplitElemnt);
                }
                if (contextMenu != null)
                {
                    contextMenu.Opened += new RoutedEventHandler(this.ContextMenu_Opened);
                    contextMenu.Closed += new RoutedEventHandler(this.ContextMenu_Closed);
                }
            }
        }

        protected override void OnClick()
        {
            base.OnClick();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (Key.Down == e.Key || Key.Up == e.Key)
            {
                this.OpenButtonMenu();
            }
            else
            {
                base.OnKeyDown(e);
            }
        }

        protected void OpenButtonMenu()
        {
            // Opening requires at least one item in ButtonMenuItemsSource and a menu found in the
            // template. Otherwise the toggle is unchecked, so a click does not leave the button
            // looking pressed.
            if (0 < buttonMenuItemsSource.Count && this.contextMenu != null)
            {
                this.contextMenu.Style = (Style)Application.Current.Resources["DorverenContextMenuStyle"];
                foreach (MenuItem menuitem in contextMenu.ItemsSource)
                {
                    menuitem.Style = (Style)Application.Current.Resources["DorverenMenuItemStyle"];
                }
                // The offsets are reset before opening so that the Opened handler measures the
                // menu from its unshifted position.
                this.contextMenu.HorizontalOffset = 0;
                this.contextMenu.VerticalOffset = 0;
                this.contextMenu.IsOpen = true;
                if (splitElement != null)
                {
                    this.splitElement.IsChecked = true;
                }
                else
                {
                    VisualStateManager.GoToState(this, "Checked", false);
                }
            }
            else
            {
                if (splitElement != null)
                {
                    this.splitElement.IsChecked = false;
                }
            }
        }

        private void OnSplitClick(object sender, RoutedEventArgs e)
        {
            this.OpenButtonMenu();
        }

        private void ContextMenu_Opened(object sender, RoutedEventArgs e)
        {
            // Places the menu's top-left corner at the button's bottom-left corner in root
            // coordinates. If the menu starts at (10, 20) and the button's bottom-left is at (110,
            // 150), the offsets become 100 and 130.
            Point p1 = contextMenu.TransformToVisual(null).Transform(new Point(0, 0));
            Point p2 = this.TransformToVisual(null).Transform(new Point(0, this.ActualHeight));
            contextMenu.HorizontalOffset = p2.X - p1.X;
            contextMenu.VerticalOffset = p2.Y - p1.Y;

            // In right-to-left layout the menu is measured and then shifted left by its own width;
            // a width of 80 turns an offset of 100 into 20.
            if (FlowDirection.RightToLeft == this.FlowDirection)
            {
                contextMenu.UpdateLayout();
                contextMenu.HorizontalOffset = contextMenu.HorizontalOffset - contextMenu.ActualWidth;
            }
        }

        private void ContextMenu_Closed(object sender, RoutedEventArgs e)
        {
            this.Focus();
            VisualStateManager.GoToState(this, "Focused", false);
            if (splitElement != null)
            {
                // Unchecking matters because Checked fires only on a change to true; a toggle left
                // checked would not reopen the menu on the next click.
                this.splitElement.IsChecked = false;
            }
            else
            {
                VisualStateManager.GoToState(this, "Unchecked", false);
            }
        }
    }
}
