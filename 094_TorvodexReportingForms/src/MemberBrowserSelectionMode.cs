/*
 * Event signature passing a sender and a Windows Forms SelectionMode.
 */
using System.Windows.Forms;

namespace Torvodex.Reporting.Forms
{
  public delegate void MemberBrowserSelectionMode(object sender, SelectionMode selectionMode);
}
