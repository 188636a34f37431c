namespace Torvodex.ListControls
{
    /// <summary>Commands a list view (or its toolbar) carries out on its selection itself.</summary>
    public enum ListViewCommands
    {
        Remove,
        Cut,
        Copy,
        Paste
    }
}
