using System;
using Torvodex.Reporting.ObjectModel.onVision;

internal unsafe partial class ManagedCallbacksContainer
{
  /// <summary>Has the host export the spreadsheet (an IDispatch pointer) as HTML; result holds the file the host wrote.</summary>
  public virtual bool ExportReportToHtml(IntPtr spreadsheet, TaskExportOptions options, out string result)
  {
    return m_pUCallbacks->ExportReportToHtml(spreadsheet, out result);
  }
}
