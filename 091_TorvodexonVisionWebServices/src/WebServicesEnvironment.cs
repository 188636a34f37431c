/*
 * Keeps process-wide web service state in one lazily created instance: settings loaded from the
 * config file once, a per-cos cache of single sign-on provider information, and machine
 * configuration read fresh on each access. Every locked member locks on the static instance, so
 * these calls are serialized.
 */
namespace Torvodex.onVision.WebServices {
  #region Using directives.
  using System;
  using System.Diagnostics;
  using System.Collections;
  using System.IO;
  using System.Web;

  using AlnoLix.ServerAPI;
  using AlnoLix.Tools.Configuration;
  using AlnoLix.Tree;
  using AlnoLix.ServerLibrary;

  using Dorveren.BI.Repository.Sso;

  #endregion Using directives.

  public sealed class WebServicesEnvironment {
    #region Constants

    private const string Const_WebServicesRegistryKeyName = @"SOFTWARE\TORVODEX AG\OlapStudio\WebServices";
    /// <summary>
    /// Server variable holding the application's physical folder, read by WorkingFolderPath.
    /// </summary>
    private const string Const_ServerVariable_ApplicationPhysicalPath = "APPL_PHYSICAL_PATH";

    #endregion Constants

    #region Members

    private static WebServicesEnvironment m_refEnvironment;
    private IRepositoryConfiguration m_refCosMachineConfiguration;
    /// <summary>
    /// Maps a cos name to its provider information; entries are added once and never removed.
    /// </summary>
    private Hashtable m_hshCosProvidersTable = new Hashtable(6);
    private Settings m_refSettings;

    #endregion Members

    #region Constructor

    private WebServicesEnvironment()
    {
      m_refSettings = new Settings();
      m_refSettings.LoadConfigFile();
    }

    #endregion Constructor

    #region Properties.

    #region Sso provider informations.

    /// <summary>
    /// Returns the cached entry if the cos is known, else asks Root.GetCustomSsoProviders and
    /// caches the answer, a null result included. On failure the error is logged and rethrown and
    /// nothing is cached, so the next call tries again.
    /// </summary>
    public ISsoProviderInformations GetSsoProviderInformations(string cos)
    {
      lock (m_refEnvironment)
      {
        // already known
        if (m_hshCosProvidersTable.ContainsKey(cos))
        {
          return m_hshCosProvidersTable[cos] as ISsoProviderInformations;
        }
        // get new info object
        else
        {
          ISsoProviderInformations providerInformation = null;
          try
          {
            providerInformation = Root.GetCustomSsoProviders(cos);
            m_hshCosProvidersTable.Add(cos, providerInformation);
            return providerInformation;

          }
          catch (Exception ex)
          {
            Log.WriteDebug(ex);
            throw ex;
          }
        }
      }
    }

    #endregion Sso provider informations.

    #region CosMachineConfiguration

    /// <summary>
    /// Returns configuration information, available from abstract 
    /// repository level.
    /// </summary>
    public IRepositoryConfiguration CosMachineConfiguration
    {
      get
      {
        lock (m_refEnvironment)
        {
          try
          {
            // Refresh runs before every read; if it or the read throws, the error is logged and
            // traced and the last good value, or null, is returned.
            DWCoreConfiguration.Singleton.Refresh();
            m_refCosMachineConfiguration = DWCoreConfiguration.Singleton.GetMachineConfiguration();
          }
          catch (Exception exp)
          {
            Log.WriteDebug(exp);
            Trace.Write("DWCoreConfiguration.Singleton.GetMachineConfiguration() failed!" + exp.Message);
          }
          return m_refCosMachineConfiguration;
        }
      }
    }

    #endregion CosMachineConfiguration

    #region WorkingFolderPath

    /// <summary>
    /// Returns physical path to virtual webservices working directory path.
    /// </summary>
    public string WorkingFolderPath
    {
      get
      {
        // Needs a current HTTP request; for example a physical path of C:\inetpub\app gives
        // C:\inetpub\app\temp.
        string physicalPath = HttpContext.Current.Request.ServerVariables[Const_ServerVariable_ApplicationPhysicalPath];
        return Path.Combine(physicalPath, "temp");
      }
    }

    #endregion WorkingFolderPath

    #region WSSettings

    public Settings WSSettings
    {
      get
      {
        lock (m_refEnvironment)
        {
          return m_refSettings;
        }
      }
    }
    #endregion

    #endregion Properties.

    #region Singleton

    public static WebServicesEnvironment Singleton
    {
      get
      {
        // First access builds the instance, which loads the config file in the constructor.
        if (m_refEnvironment == null)
          m_refEnvironment = new WebServicesEnvironment();

        return m_refEnvironment;
      }
    }
    #endregion
  } //Class
} //Namespace
