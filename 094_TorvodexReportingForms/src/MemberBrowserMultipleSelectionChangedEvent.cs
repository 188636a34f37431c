/*
 * Event signature raised with only a sender when multiple selection changes.
 */
namespace Torvodex.Reporting.Forms
{
  public delegate void MemberBrowserMultipleSelectionChangedEvent(object sender);
}
