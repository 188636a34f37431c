/*
 * Event signature for a close button, taking the standard sender and event arguments.
 */
using System;

namespace Torvodex.Reporting.Forms
{
  public delegate void CloseButtonEvent(object sender, EventArgs e);
}
