/*
 * Folder locations an explorer view can open, plus Unknown.
 */
namespace Torvodex.Reporting.Forms
{
  public enum ExploreLocation
  {
    Unknown = -1,
    GlobalFolder = 0,
    LocalFolder = 1,
    TemplatesFolder = 2,
    MyComputer = 3,
    MyDocuments = 4,
    MyNetwork = 5
  }
}
