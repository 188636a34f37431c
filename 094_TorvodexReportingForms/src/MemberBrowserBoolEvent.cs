/*
 * Event signature carrying a sender and one bool value.
 */
namespace Torvodex.Reporting.Forms
{
  public delegate void MemberBrowserBoolEvent(object sender, bool value);
}
