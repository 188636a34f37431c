/*
 * Display styles for an item view: small icons, large icons, tree, or Unknown.
 */
namespace Torvodex.Reporting.Forms
{
  public enum AppearanceType
  {
    Unknown = -1,
    SmallIcons = 0,
    LargeIcons = 1,
    Tree = 2
  }
}
