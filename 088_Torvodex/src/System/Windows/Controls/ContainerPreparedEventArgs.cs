/*
 * Event data that pairs a TreeViewItemExtended container with the item it shows; the constructor
 * sets both, and both stay writable.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace System.Windows.Controls
{
    public class ContainerPreparedEventArgs : EventArgs
    {
        public ContainerPreparedEventArgs(TreeViewItemExtended container, Object item)
        {
            this.Container = container;
            this.Item = item;
        }

        public TreeViewItemExtended Container { get; set; }
        public Object Item { get; set; }
    }
}
