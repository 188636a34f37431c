/*
 * Lets an element inside a ContextMenu act as a submenu host when its attached CheckSubMenu flag
 * is true. Each time the element gets focus, it shows the first nested ContextMenu and opens the
 * first nested Popup it finds. When the element has no nested ContextMenu, it collapses the
 * ContextMenus under its parent ContextMenu, and when it has no nested Popup, it closes the Popups
 * found there. The flag itself only adds or removes the GotFocus handler.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace Dorveren.Common.Controls.Helpers
{
    public class ContextMenuHelper
    {

        public static readonly DependencyProperty CheckSubMenuProperty = DependencyProperty.RegisterAttached(
"CheckSubMenu",
typeof(Boolean),
typeof(ContextMenuHelper),
new PropertyMetadata(new PropertyChangedCallback(CheckSubMenuPropertyChanged)));

        public static Boolean GetCheckSubMenu(DependencyObject d)
        {
            return (Boolean)d.GetValue(CheckSubMenuProperty);
        }

        public static void SetCheckSubMenu(DependencyObject d, Boolean value)
        {
            d.SetValue(CheckSubMenuProperty, value);
        }

        /// <summary>
        /// The callback runs only when the value changes, and the Boolean default is false. As a
        /// result, the handler is added once on a change from false to true and removed on a change
        /// from true to false.
        /// </summary>
        private static void CheckSubMenuPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var element = d as FrameworkElement;
            if ((Boolean)e.NewValue)
            {
                element.GotFocus += OnSubMenuGotFocus;
            }
            else
            {
                element.GotFocus -= OnSubMenuGotFocus;
            }
        }

        private static void OnSubMenuGotFocus(object sender, RoutedEventArgs e)
        {
            var element = (FrameworkElement)sender;
            if (element == null) return;

            // Only the first nested ContextMenu is shown, and any further ones keep their current
            // visibility.
            var subMenusInside = element.GetChildrenByType<ContextMenu>(c => c != null);
            if (subMenusInside.Count > 0) subMenusInside[0].Visibility = Visibility.Visible;
            else
            {
                var currentSubMenu = element.Parent as ContextMenu;
                var subMenusOnSameLevel = currentSubMenu.GetChildrenByType<ContextMenu>(c => c != null);
                foreach (var subMenu in subMenusOnSameLevel) subMenu.Visibility = Visibility.Collapsed;
            }

            var popupsInside = element.GetChildrenByType<Popup>(p => p != null);
            if (popupsInside.Count > 0) popupsInside[0].IsOpen = true;
            else
            {
                var currentSubMenu = element.Parent as ContextMenu;
                var popupsOnSameLevel = currentSubMenu.GetChildrenByType<Popup>(p => p != null);
                foreach (var popup in popupsOnSameLevel) popup.IsOpen = false;
            }
        }
    }
}
