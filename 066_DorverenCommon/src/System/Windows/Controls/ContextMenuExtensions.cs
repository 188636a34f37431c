/*
 * Fluent helpers that build context menus in code: each method adds an item or separator to the
 * given ContextMenu, or sets its position, and returns that same menu so calls can be chained.
 * Every AddMenuItem overload applies the DorverenContextMenuStyle and DorverenMenuItemStyle
 * resources from the application and marks the item with ContextMenuHelper.SetCheckSubMenu.
 * SetRelativePosition places the menu under an element, using coordinates relative to the
 * application's root visual.
 */
using System;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace System.Windows.Controls
{
    public static class ContextMenuExtensions
    {

        /// <summary>
        /// Icon paths are resolved as relative URIs; a null or empty iconUri gives an item with no
        /// icon, and margin applies only to the icon image.
        /// </summary>
        public static ContextMenu AddMenuItem(this ContextMenu contextMenu,string header, string iconUri, RoutedEventHandler handler, Thickness margin) {
            contextMenu.Style = ( Style)(System.Windows.Application.Current.Resources["DorverenContextMenuStyle"]);
            MenuItem menuItem = new MenuItem { Header = header };
            menuItem.Style = (Style)(System.Windows.Application.Current.Resources["DorverenMenuItemStyle"]);
            menuItem.Click += handler;
            Dorveren.Common.Controls.Helpers.ContextMenuHelper.SetCheckSubMenu(menuItem, true);
            if (!string.IsNullOrEmpty(iconUri)) {
                Image image = new Image {
                   Margin = margin,
                   Source = new BitmapImage(new Uri(iconUri, UriKind.Relative))
                };
                menuItem.Icon = image;
            }

            contextMenu.Items.Add(menuItem);
            return contextMenu;
        }

        public static ContextMenu AddSeperator(this ContextMenu contextMenu)
        {
            Separator seprator = new Separator();
            // The separator is drawn with a fixed #FFb4b4b4 brush and has 4 units of space below
            // it.
            seprator.Foreground =Dorveren.Common.Controls.Helpers.ColorHelper.GetSolidColorBrushFromHex("#FFb4b4b4");
            seprator.Margin = new Thickness(0, 0, 0, 4);
            contextMenu.Items.Add(seprator);
            return contextMenu;
        }

        /// <summary>
        /// The handler is attached to both the menu item's Click and the checkbox's Click. The
        /// checkbox also gets black text, with DisplayDirtyFlag turned off.
        /// </summary>
        public static ContextMenu AddMenuItem(this ContextMenu contextMenu, Dorveren.Common.Controls.CheckBox checkBox, RoutedEventHandler handler)
        {
            contextMenu.Style = (Style)(System.Windows.Application.Current.Resources["DorverenContextMenuStyle"]);
            MenuItem menuItem = new MenuItem { Header = checkBox };
            menuItem.Style = (Style)(System.Windows.Application.Current.Resources["DorverenMenuItemStyle"]);
            menuItem.Click += handler;
            Dorveren.Common.Controls.Helpers.ContextMenuHelper.SetCheckSubMenu(menuItem, true);

            checkBox.Foreground = Dorveren.Common.Controls.Helpers.ColorHelper.GetSolidColorBrushFromHex("#FF000000");
            checkBox.Click+= handler;            
            checkBox.DisplayDirtyFlag = false;          
            
            contextMenu.Items.Add(menuItem);
            return contextMenu;
        }

        public static ContextMenu AddMenuItem(this ContextMenu contextMenu, string header, string iconUri, ContextMenu subMenu)
        {
            contextMenu.Style = (Style)(System.Windows.Application.Current.Resources["DorverenContextMenuStyle"]);
            MenuItem menuItem = new MenuItem();
            Dorveren.Common.Controls.Helpers.ContextMenuHelper.SetCheckSubMenu(menuItem, true);

            // The header is a horizontal StackPanel holding the header text, a right-arrow image
            // and a Popup that hosts subMenu, offset 200 units to the left; nothing here opens the
            // Popup.
            StackPanel sp = new StackPanel();            
            sp.Orientation = Orientation.Horizontal;
            sp.Background = new SolidColorBrush(Colors.Transparent);

            TextBlock txtBlock = new TextBlock();            
            txtBlock.TextAlignment = TextAlignment.Left;
            txtBlock.HorizontalAlignment = HorizontalAlignment.Left;
            txtBlock.Text = header;
            txtBlock.FontSize = 11;
            txtBlock.FontFamily = new FontFamily("Arial");
            txtBlock.Foreground =Dorveren.Common.Controls.Helpers.ColorHelper.GetSolidColorBrushFromHex("#FF000000");
            txtBlock.Height = 18;
            sp.Children.Add(txtBlock);

            Image image = new Image();
            image.Margin = new Thickness(20, -5, -6, 0);
            image.Source = new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Shell/Assets/Images/right_arrow_menu_item.png", UriKind.Relative));
            sp.Children.Add(image);

            Popup pp = new Popup();            
            pp.Margin = new Thickness(2);
            pp.Child = subMenu;
            pp.VerticalOffset = 0;
            pp.HorizontalOffset = -200;
            sp.Children.Add(pp);

            menuItem.Header = sp;
            menuItem.Style = (Style)(System.Windows.Application.Current.Resources["DorverenMenuItemStyle"]);

            if (!string.IsNullOrEmpty(iconUri))
            {
                Image iconImage = new Image();

                iconImage.Margin = new Thickness(3, 0, 4, 0);
                iconImage.Source = new BitmapImage(new Uri(iconUri, UriKind.Relative));
                menuItem.Icon = iconImage;
            }
            contextMenu.Items.Add(menuItem);
            return contextMenu;
        }


        /// <summary>
        /// Offsets are measured from the root visual's origin: the menu's top is set to the
        /// element's bottom edge and its left to the element's left edge.
        /// </summary>
        public static ContextMenu SetRelativePosition(this ContextMenu contextMenu, FrameworkElement element) {

            FrameworkElement rootElement = Application.Current.RootVisual as FrameworkElement;

            Size rootWidth = rootElement.RenderSize;



            var relativeLocation = element.TransformToVisual(rootElement).Transform(new Point(0, 0));


            contextMenu.VerticalOffset = relativeLocation.Y + element.ActualHeight;
            contextMenu.HorizontalOffset = relativeLocation.X;

            // When the element starts less than 50 units from the root's right edge, the menu is
            // pulled to 110 units from that edge; e.g. with root width 800 and element X 770, 30 <
            // 50, so HorizontalOffset becomes 690.
            if ((rootWidth.Width - relativeLocation.X) < 50)
            {
                contextMenu.HorizontalOffset = rootWidth.Width - 110;
            }
            Thickness elementMargin = element.Margin;
            // A negative left margin shifts the menu further left by the same amount; e.g. an
            // offset of 100 with a margin of -10 becomes 90.
            if (elementMargin.Left < 0)
            {
                contextMenu.HorizontalOffset = contextMenu.HorizontalOffset + elementMargin.Left;
            }
            return contextMenu;
        }
       
    }
}
