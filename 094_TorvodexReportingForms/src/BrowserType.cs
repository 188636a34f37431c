/*
 * Kinds of browser: a preview pane, pickers for OLAP objects, reports, servers and slices, and
 * single-member selection.
 */
namespace Torvodex.Reporting.Forms
{
  public enum BrowserType
  {
    PanePreviewControl = 0,
    PickCube = 1,
    PickDatabase = 2,
    PickDimension = 3,
    PickHierarchy = 4,
    PickCalculation = 5,
    PickLevel = 6,
    PickList = 7,
    PickMember = 8,
    PickProperty = 9,
    PickReport = 10,
    PickServer = 11,
    PickSlices = 12,
    SelectOneMember = 13
  }
}
