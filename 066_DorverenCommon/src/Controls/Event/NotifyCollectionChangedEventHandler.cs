/*
 * Declares collection operation names and a collection-change handler delegate.
 */
namespace Dorveren.Common.Controls.Event
{
    public enum CollectionOperation
    {
        Add,
        Clear,
        Remove,
        Replace
    }

    /// <summary>
    /// Has the same signature as the System.Collections.Specialized handler but is a separate
    /// delegate type, so the two don't convert implicitly.
    /// </summary>
    public delegate void NotifyCollectionChangedEventHandler(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e);
}
