namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Whether a grid shows its summary footer (FooterVisibilityConverter).
    /// </summary>
    public enum DataGridFooterVisibility
    {
        None,
        Summary
    }
}
