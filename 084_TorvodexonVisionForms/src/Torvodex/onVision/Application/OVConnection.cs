namespace Torvodex.onVision.Application
{
  using System;
  using Torvodex.Common.ObjectModel;
  using Torvodex.onVision.ObjectModel;
  using Torvodex.Reporting.Common;

  /// <summary>
  /// The connection of an onVision session: the application connection with the callback its
  /// list executors report to.
  /// </summary>
  public sealed class OVConnection
  {
    private readonly IApplicationConnection connection;
    private readonly ListExecutorCallback listExecutorCallback;

    public OVConnection(IApplicationConnection connection, ListExecutorCallback listExecutorCallback)
    {
      this.connection = connection;
      this.listExecutorCallback = listExecutorCallback;
    }

    public IApplicationConnection Connection
    {
      get { return connection; }
    }

    public ListExecutorCallback ListExecutorCallback
    {
      get { return listExecutorCallback; }
    }

    /// <summary>
    /// Whether the session's language is known in the project; languageIsUnknown tells that no
    /// language of the project is set for it.
    /// </summary>
    public bool CheckLanguage(out bool languageIsUnknown)
    {
      ICommonSubSystem common = connection.CommonSubSystem;
      languageIsUnknown = common == null || common.Language == null;
      return !languageIsUnknown;
    }

    public bool LogOut()
    {
      return connection.LogOut();
    }
  }
}
