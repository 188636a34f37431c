using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Searches below an element in the visual tree.
    /// </summary>
    public static class VisualTreeExtensions
    {
        /// <summary>
        /// Every element of type T below the element (depth first) that the predicate accepts.
        /// </summary>
        public static List<T> GetChildrenByType<T>(this DependencyObject element, Func<T, bool> predicate) where T : DependencyObject
        {
            var found = new List<T>();
            if (element == null) return found;
            int count = VisualTreeHelper.GetChildrenCount(element);
            for (int i = 0; i < count; i++)
            {
                var child = VisualTreeHelper.GetChild(element, i);
                var typed = child as T;
                if (typed != null && predicate(typed)) found.Add(typed);
                found.AddRange(child.GetChildrenByType(predicate));
            }
            return found;
        }
    }
}
