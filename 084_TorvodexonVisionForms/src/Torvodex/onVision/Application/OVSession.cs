/*
 * Represents one logged-in session of the application: it wraps the IApplicationConnection in an
 * OVConnection, answers licence checks, and drives language checking, database alias login and
 * logout. Interactive dialogs appear only when the application type is RunTime, which is also the
 * only case in which ReportingForms is created; for other types it stays null. ConnectToDatabases
 * logs in every alias marked for connection in two passes. It collects per-alias error texts
 * through the LoggedInFailed event into loginErrors, which that call creates. Close ends the
 * session by logging out and clearing the connection, which makes IsActive false and turns
 * DisconnectDatabases into a no-op.
 */
namespace Torvodex.onVision.Application
{
  using Torvodex.Common.Controls;
  using Torvodex.List.Executor;
  using Torvodex.onVision.Forms;
  using Torvodex.onVision.ObjectModel;
  using Torvodex.onVision.Forms.Resources;
  using Torvodex.Reporting.Common;
  using Torvodex.Olap.ObjectModel;

  using System;
  using System.Collections.Generic;
  using System.Windows.Forms;
  using System.Runtime.InteropServices;

  /// <summary>
  /// OVSession
  /// </summary>
  public sealed class OVSession
  {
    /// <summary>
    /// The Win32 UpdateWindow call sends a pending WM_PAINT straight to the window. It is used
    /// below to repaint the main window before the alias logins start.
    /// </summary>
    [DllImport("user32.dll")]
    private static extern bool UpdateWindow(IntPtr hWnd);

    internal OVSession(OVApplication _application, IApplicationConnection _connection)
    {
      application = _application;
      connection = new OVConnection(_connection, new ListExecutorCallback(_application.Callbacks));
      // repForms stays null for any other application type. CheckLanguage uses it only on the
      // RunTime path.
      if (application.Context.ApplicationInfo.Type == ApplicationType.RunTime)
        repForms = new ReportingForms(this);
    }

    /// <summary>
    /// Gets a value indicating whether the session is active.
    /// </summary>
    public Boolean IsActive
    {
      get { return connection != null; }
    }

    /// <summary>
    /// Gets the OV application.
    /// </summary>
    public OVApplication Application
    {
      get { return application; }
    }

    public OVConnection Connection
    {
      get { return connection; }
    }

    /// <summary>
    /// Gets a value indicating whether the user has the viewer rights.
    /// </summary>
    public Boolean IsViewerUser
    {
      get
      {
        return application.Context.License == LicenseMode.Viewer;
      }
    }

    public Boolean IsDesignerUser
    {
      get
      {
        return application.Context.License == LicenseMode.Designer ||
          application.Context.License == LicenseMode.WebDesigner;
      }
    }

    public ReportingForms ReportingForms
    {
      get { return repForms; }
    }

    /// <summary>
    /// Folders are released and the application is notified before logout is tried, even if logout
    /// then fails. Only a successful LogOut clears connection; on failure the session stays active
    /// and Close returns false, so it can be called again. Calling it on a closed session returns
    /// true.
    /// </summary>
    public Boolean Close()
    {
      if (connection != null)
      {
        connection.Connection.ReportCatalog.ReleaseFolders();
        application.OnLogout(this);

        if (connection.LogOut())
        {
          connection = null;
          return true;
        }
        else
          return false;
      }
      return true;
    }

    /// <summary>
    /// Returns true when the connection accepts the language. Otherwise, in RunTime, the message
    /// stack is shown, and the user is offered LanguagesForm only when the language is reported
    /// unknown; a result of -1 gives false. Other application types simply return false.
    /// </summary>
    public bool CheckLanguage()
    {
      bool bLanguageIsUnknown = false;
      if (this.connection.CheckLanguage(out bLanguageIsUnknown))
        return true;
      if (application.Context.ApplicationInfo.Type == ApplicationType.RunTime)
      {
        application.Context.Messages.ShowStack();
        return bLanguageIsUnknown && repForms.LanguagesForm() != -1;
      }
      return false;
    }

    /// <summary>
    /// Returns false when the user cancels a login dialog. Outside RunTime it also returns false
    /// when any alias fails, after replacing failedAliases with a new dictionary that maps each
    /// failed alias to its error text. Otherwise it returns true, naming aliases that still fail in
    /// one error message.
    /// </summary>
    public bool ConnectToDatabases(ref Dictionary<IDatabaseAlias, string> failedAliases)
    {
      List<IDatabaseAlias> failedDbAliases = new List<IDatabaseAlias>();

      if (application.Context.ApplicationInfo.Type == ApplicationType.RunTime)
      {
        foreach (IDatabaseAlias dbAlias in connection.Connection.OlapSubSystem.DatabaseAliases)
        {
          // Before any login, RunTime collects aliases set to connect that lack enough login
          // information. When messages are shown, the user can supply it in the first-time login
          // dialog.
          if (dbAlias.CurrentUserSettings.Connect && !dbAlias.CurrentUserSettings.HasSufficientLoginInfo)
            failedDbAliases.Add(dbAlias);
        }
        if (failedDbAliases.Count > 0 && application.Context.Messages.ShowMessages)
        {
          var form = new Torvodex.Reporting.Forms.DBAliasUserSettingsForm(connection.Connection,
            Torvodex.Reporting.Forms.DBAliasUserSettingsForm.Mode.LoginFirstTime);
          try
          {
            form.Initialize(failedDbAliases, null);
            form.ShowDialog(application.Context.MainWindow);
            // Cancel aborts the whole connect. Ignore empties the list, so those aliases are
            // logged in normally in the first pass below.
            if (form.UserResult == Torvodex.Reporting.Forms.DBAliasUserSettingsForm.Result.Cancel)
              return false;
            else
            if (form.UserResult == Torvodex.Reporting.Forms.DBAliasUserSettingsForm.Result.Ignore)
              failedDbAliases.Clear();
          }
          finally
          {
            if (form != null)
              form.Dispose();
          }
        }
      }
      // Repaint window
      if (application.Context.MainWindow.Handle != IntPtr.Zero)
      {
        UpdateWindow(application.Context.MainWindow.Handle);
      }
      using (application.Context.ApplicationLog.Time(TimeId.AliasesConnect, "Connecting to aliases (part 1)"))
      {
        // First: Check, which Database fails during the "Login"
        loginErrors = new Dictionary<string, string>();
        foreach (IDatabaseAlias dbAlias in connection.Connection.OlapSubSystem.DatabaseAliases)
        {
          if (dbAlias.CurrentUserSettings.Connect)
          {
            // An alias left in the list from the first dialog is taken out of it and not logged in
            // during this pass. The list therefore ends up holding only aliases whose login failed
            // here. Example: aliases A and B both connect, A came from the first dialog without
            // Ignore, and B fails its login; the list becomes [B].
            if (failedDbAliases.Contains(dbAlias))
              failedDbAliases.Remove(dbAlias);
            else
            {
              // The handler is attached only around this Login call, so loginErrors receives texts
              // only from this pass.
              dbAlias.LoggedInFailed += alias_LoggedInFailed;
              if (!dbAlias.Login())
                failedDbAliases.Add(dbAlias);
              dbAlias.LoggedInFailed -= alias_LoggedInFailed;
            }
          }
        }
      }

      if (application.Context.ApplicationInfo.Type == ApplicationType.RunTime)
      {
        // When messages are suppressed, the failures skip the dialog and go straight to the retry
        // pass below.
        if (failedDbAliases.Count > 0 && application.Context.Messages.ShowMessages)
        {
          var form = new Torvodex.Reporting.Forms.DBAliasUserSettingsForm(connection.Connection,
            Torvodex.Reporting.Forms.DBAliasUserSettingsForm.Mode.ConnectingLogin);
          form.Initialize(failedDbAliases, loginErrors);
          form.ShowDialog(application.Context.MainWindow);
          if (form.UserResult == Torvodex.Reporting.Forms.DBAliasUserSettingsForm.Result.Cancel)
            return false;
          else
          if (form.UserResult == Torvodex.Reporting.Forms.DBAliasUserSettingsForm.Result.IgnoreConnections)
            failedDbAliases.Clear();
        }
      }
      else
      {
        if (failedDbAliases.Count > 0)
        {
          failedAliases = new Dictionary<IDatabaseAlias, string>();
          // Each failed alias needs an entry in loginErrors keyed by its UniqueName, because the
          // indexer throws KeyNotFoundException otherwise.
          for (int index = 0; index < failedDbAliases.Count; index++)
            failedAliases.Add(failedDbAliases[index], loginErrors[failedDbAliases[index].UniqueName]);
          return false;
        }
      }

      loginErrors = null;

      string errMsg = null;
      using (application.Context.ApplicationLog.Time(TimeId.AliasesConnect, "Connecting to aliases (part 2)"))
      {
        // second: as a safe haven, "Login" again
        foreach (IDatabaseAlias dbAlias in failedDbAliases)
        {
          // Names of aliases that fail again are joined with ", ". For failures on A and then C,
          // errMsg goes from null to "A" to "A, C".
          if (dbAlias.CurrentUserSettings.Connect)
          {
            if (!dbAlias.Login())
              errMsg += (string.IsNullOrEmpty(errMsg) ? "" : ", ") + dbAlias.UniqueName;
          }
        }
      }

      if (!string.IsNullOrEmpty(errMsg))
        application.Context.Messages.Error(Strings.Error_DBAliasesLoginFailed, errMsg);

      return true;
    }

    /// <summary>
    /// Logs out every alias that is currently connected. Does nothing once Close has cleared the
    /// connection.
    /// </summary>
    public void DisconnectDatabases()
    {
      if (connection == null)
        return;
      foreach (IDatabaseAlias dbAlias in connection.Connection.OlapSubSystem.DatabaseAliases)
      {
        if (dbAlias.Connected)
        {
          dbAlias.Logout();
        }
      }
    }

    /// <summary>
    /// Maps the failure type to a localized text stored under the alias's UniqueName.
    /// Dictionary.Add throws ArgumentException if the same alias reports twice before loginErrors
    /// is replaced.
    /// </summary>
    private void alias_LoggedInFailed(object sender, DatabaseAliasLoggedInFailedEventArgs e)
    {
      switch (e.Error)
      {
        case DatabaseAliasLoggedInFailedEventArgs.LogInErrorType.EmptyDBName:
          this.loginErrors.Add(e.DatabaseAlias.UniqueName, Strings.Error_DBAliasLoginFailed_EmptyDBName);
          break;
        case DatabaseAliasLoggedInFailedEventArgs.LogInErrorType.ProviderError:
          this.loginErrors.Add(e.DatabaseAlias.UniqueName, string.Format(Strings.Error_DBAliasLoginFailed_ProviderError, "Exception"));
          break;
        case DatabaseAliasLoggedInFailedEventArgs.LogInErrorType.NotSufficientLoginInfo:
          this.loginErrors.Add(e.DatabaseAlias.UniqueName, Strings.Error_DBAliasLoginFailed_NotEnoughLoginInfo);
          break;
        case DatabaseAliasLoggedInFailedEventArgs.LogInErrorType.ProviderProviderMessage:
          this.loginErrors.Add(e.DatabaseAlias.UniqueName, string.Format(Strings.Error_DBAliasLoginFailed_ProviderError, e.ErrorMessage));
          break;
        default:
          this.loginErrors.Add(e.DatabaseAlias.UniqueName, e.ErrorMessage);
          break;
      }
    }

    private OVApplication application;
    private OVConnection connection;
    private ReportingForms repForms;
    private Dictionary<string, string> loginErrors;
  }
}
