using System;
using System.Windows;
using System.Windows.Controls;

namespace System.Windows.Controls
{
    /// <summary>
    /// A TreeViewItem whose child containers are TreeViewItemExtended too and that tells when it
    /// has prepared a child container for its data item (ContainerPrepared).
    /// </summary>
    public class TreeViewItemExtended : TreeViewItem
    {
        public event EventHandler<ContainerPreparedEventArgs> ContainerPrepared;

        protected override DependencyObject GetContainerForItemOverride()
        {
            return new TreeViewItemExtended();
        }

        protected override bool IsItemItsOwnContainerOverride(object item)
        {
            return item is TreeViewItemExtended;
        }

        protected override void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            base.PrepareContainerForItemOverride(element, item);
            EventHandler<ContainerPreparedEventArgs> containerPrepared = ContainerPrepared;
            if (containerPrepared != null)
            {
                containerPrepared(this, new ContainerPreparedEventArgs((TreeViewItemExtended)element, item));
            }
        }
    }
}
