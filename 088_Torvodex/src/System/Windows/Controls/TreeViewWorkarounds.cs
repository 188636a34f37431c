/*
 * Extension methods that search a TreeView's nested item containers depth-first, because the
 * tree's own ItemContainerGenerator only knows its top-level items. Each public method first asks
 * the tree's generator directly. If that fails, it walks each top-level item's container and
 * recurses through that container's ItemContainerGenerator and Items. A level whose item has no
 * generated container ends the search at that level: later siblings there are not visited, but the
 * caller's loop goes on with its own next item.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace System.Windows.Controls
{
    public static class TreeViewWorkarounds
    {
        /// <summary>
        /// Checks each container before its descendants and returns the first one that matches, or
        /// null if none does.
        /// </summary>
        public static TreeViewItem FindContainer(this TreeView treeView, Predicate<TreeViewItem> condition)
        {
            return FindContainer(treeView.ItemContainerGenerator, treeView.Items, condition);
        }

        private static TreeViewItem FindContainer(ItemContainerGenerator parentItemContainerGenerator, ItemCollection itemCollection, Predicate<TreeViewItem> condition)
        {
            foreach (var item in itemCollection)
            {

                var container = (TreeViewItem)parentItemContainerGenerator.ContainerFromItem(item);
                // ContainerFromItem gives null for an item without a generated container, so
                // nothing below it can be reached.
                if (container == null)
                    return null;

                if (condition(container))
                    return container;

                // Descends through the child's own generator, because nested containers belong to
                // their parent TreeViewItem rather than to the tree.
                var result = FindContainer(container.ItemContainerGenerator, container.Items, condition);
                if (result != null)
                    return result;
            }
            return null;
        }

        public static TreeViewItem ContainerFromItem(this TreeView treeView, object item)
        {
            // This direct lookup only succeeds for top-level items.
            var treeViewContainer = (TreeViewItem)treeView.ItemContainerGenerator.ContainerFromItem(item);
            if (treeViewContainer != null)
                return treeViewContainer;

            return ContainerFromItem(treeView.ItemContainerGenerator, treeView.Items, item);
        }

        private static TreeViewItem ContainerFromItem(ItemContainerGenerator parentItemContainerGenerator, ItemCollection itemCollection, object item)
        {
            foreach (var childItem in itemCollection)
            {
                var parentContainer = (TreeViewItem)parentItemContainerGenerator.ContainerFromItem(childItem);
                if (parentContainer == null)
                    return null;

                // Checks this container's direct children before going deeper.
                var containerForItem = (TreeViewItem)parentContainer.ItemContainerGenerator.ContainerFromItem(item);
                if (containerForItem != null)
                    return containerForItem;

                var recursionResult = ContainerFromItem(parentContainer.ItemContainerGenerator, parentContainer.Items, item);
                if (recursionResult != null)
                    return recursionResult;
            }
            return null;
        }

        public static object ItemFromContainer(this TreeView treeView, TreeViewItem container)
        {
            var treeViewContainer = treeView.ItemContainerGenerator.ItemFromContainer(container);
            // ItemFromContainer returns DependencyProperty.UnsetValue for a container it does not
            // own, so both it and null count as not found.
            if (treeViewContainer != null && treeViewContainer != DependencyProperty.UnsetValue)
                return treeViewContainer;

            return ItemFromContainer(treeView.ItemContainerGenerator, treeView.Items, container);
        }

        private static object ItemFromContainer(ItemContainerGenerator parentItemContainerGenerator, ItemCollection itemCollection, TreeViewItem container)
        {
            foreach (var childItem in itemCollection)
            {
                var parentContainer = (TreeViewItem)parentItemContainerGenerator.ContainerFromItem(childItem);
                if (parentContainer == null)
                    return null;

                var itemForContainer = parentContainer.ItemContainerGenerator.ItemFromContainer(container);
                // The same UnsetValue check applies at each nested generator. The recursive search
                // itself returns plain null when nothing is found.
                if (itemForContainer != null && itemForContainer != DependencyProperty.UnsetValue)
                    return itemForContainer;

                var recursionResult = ItemFromContainer(parentContainer.ItemContainerGenerator, parentContainer.Items, container);
                if (recursionResult != null)
                    return recursionResult;
            }
            return null;
        }
    }
}
