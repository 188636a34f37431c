namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Item of a TreeView's ItemsSource; IsFocus marks the item whose TreeViewItem takes the focus.
    /// </summary>
    public class HierarchicalItem
    {
        public bool IsFocus { get; set; }
    }
}
