using System.Windows;
using System.Windows.Media;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Visual-tree helpers shared by the controls.
    /// </summary>
    public static class CommonUtils
    {
        /// <summary>
        /// The nearest ancestor of type T in the visual tree, or null when there is none.
        /// </summary>
        public static T FindUpVisualTree<T>(DependencyObject element) where T : DependencyObject
        {
            var current = element != null ? VisualTreeHelper.GetParent(element) : null;
            while (current != null && !(current is T))
            {
                current = VisualTreeHelper.GetParent(current);
            }
            return current as T;
        }
    }
}
