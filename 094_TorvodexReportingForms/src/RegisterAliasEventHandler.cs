using System;

namespace Torvodex.Reporting.Forms
{
  /// <summary>
  /// Event signature for alias registration, taking the standard sender and event arguments.
  /// </summary>
  public delegate void RegisterAliasEventHandler(object sender, EventArgs args);
}
