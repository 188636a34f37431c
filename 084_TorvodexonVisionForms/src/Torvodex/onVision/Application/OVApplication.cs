namespace Torvodex.onVision.Application
{
  using System;
  using Torvodex.onVision.ObjectModel;
  using Torvodex.Reporting.Common;

  /// <summary>
  /// The onVision client application as the host hands it in: its context (info, licence,
  /// messages, main window, log) and the host's callbacks. It opens the sessions of the
  /// application's connections.
  /// </summary>
  public sealed class OVApplication
  {
    private readonly IApplicationContext context;
    private readonly IOVApplicationCallbacks callbacks;

    public OVApplication(IApplicationContext context, IOVApplicationCallbacks callbacks)
    {
      this.context = context;
      this.callbacks = callbacks;
    }

    public IApplicationContext Context
    {
      get { return context; }
    }

    public IOVApplicationCallbacks Callbacks
    {
      get { return callbacks; }
    }

    /// <summary>Raised when a session is about to log out.</summary>
    public event EventHandler<OVSessionEventArgs> LoggingOut;

    /// <summary>Opens the session of a logged-in connection.</summary>
    public OVSession CreateSession(IApplicationConnection connection)
    {
      return new OVSession(this, connection);
    }

    internal void OnLogout(OVSession session)
    {
      EventHandler<OVSessionEventArgs> handler = LoggingOut;
      if (handler != null)
        handler(this, new OVSessionEventArgs(session));
    }
  }

  public class OVSessionEventArgs : EventArgs
  {
    public OVSessionEventArgs(OVSession session)
    {
      Session = session;
    }

    public OVSession Session { get; private set; }
  }
}
