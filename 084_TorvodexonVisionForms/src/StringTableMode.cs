namespace Torvodex.onVision.Forms
{
  /// <summary>What the string table dialog is opened for.</summary>
  public enum StringTableMode
  {
    /// <summary>Browse and edit the strings.</summary>
    BrowseStrings,
    /// <summary>Pick one string; editing is disabled.</summary>
    SelectString,
    /// <summary>Show the strings with the control's defaults.</summary>
    ReadOnly
  }
}
