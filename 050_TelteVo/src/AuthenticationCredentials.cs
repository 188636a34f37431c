using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace TelteVo
{
	/// <summary>
	/// This class represents a container for storing all the login credentials for the login control
	/// </summary>
	[
	ProgId("TelteVo.AuthenticationCredentials"),
	Guid("B4294191-2DB0-4b14-8817-647E101CD356"),
	Description("Authentication system provider credential class storing latest login parameters."),
	ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true)
	]
	public class AuthenticationCredentials
	{
		private Torvodex.Common.Tools.Authentication.AuthenticationCredentials m_AuthenticationCredentials;

		/// <summary>
		/// The constructor of the credential class.
		/// </summary>
		public AuthenticationCredentials()
		{
			// Every new instance gets an inner object here, so the null checks below only matter
			// after Internal has been set to null.
			m_AuthenticationCredentials = new Torvodex.Common.Tools.Authentication.AuthenticationCredentials("dummy", "dummy");
		}

		/// <summary>
		/// Initialize the credential class with information about application and repository
		/// </summary>
		/// <param name="sApplicationName">The name of the application</param>
		/// <param name="sRepositoryName">The name of the repository to run on</param>
		[Description("Initialize the credential class with information about application and repository")]
		[DispId(1610743812)]
		public void Initialize(string sApplicationName, string sRepositoryName)
		{
			// This replaces the inner object. Any user name, password, project or provider set
			// before this call is dropped, not carried over.
			m_AuthenticationCredentials = new Torvodex.Common.Tools.Authentication.AuthenticationCredentials(sApplicationName, sRepositoryName);
		}

		/// <summary>
		/// Internal access to the Authentication credentials
		/// </summary>
		internal Torvodex.Common.Tools.Authentication.AuthenticationCredentials Internal
		{
			// Returns the same inner object, not a copy. Changes made through it show up in this
			// wrapper too.
			get{return m_AuthenticationCredentials;}
			// This may be set to null. Every getter then returns its default and every setter
			// ignores the value.
			set{m_AuthenticationCredentials = value;}
		}

		/// <summary>
		/// Delete the latest stored entry in registry for the combination of application and repository
		/// </summary>
		/// <param name="sApplicationName">The name of the application</param>
		/// <param name="RepositoryName">The repository name</param>
		[Description("Delete the latest stored entry in registry for the combination of application and repository")]
		public static void DeleteValue(string sApplicationName, string RepositoryName)
		{
			// This is static and works without an instance. It only forwards the application and
			// repository names to the inner type.
			Torvodex.Common.Tools.Authentication.AuthenticationCredentials.DeleteValue(sApplicationName, RepositoryName);
		}

		/// <summary>
		/// Get the latest repository name for an application
		/// </summary>
		/// <param name="sApplicationName">The application name</param>
		/// <returns>The latest repository name for the application</returns>
		[Description("returns the latest connected reposiory name for the application.")]
		public static string GetLatestSavedRepositoryName(string sApplicationName)
		{
			// Static like DeleteValue, so a host can ask for the last repository before creating
			// any credentials.
			return Torvodex.Common.Tools.Authentication.AuthenticationCredentials.GetLatestSavedRepositoryName(sApplicationName);
		}

		/// <summary>
		/// Save the current settings to the registry
		/// </summary>
		/// <returns>True if the values could be saved to the registry</returns>
		[DispId(1610743813),
		Description("Save the current settings to the registry")]
		public bool Save()
		{
			// Without an inner object nothing is written and false is returned.
			if(m_AuthenticationCredentials != null){
				return m_AuthenticationCredentials.Save();
			}
			return false;
		}

		/// <summary>
		/// Load the login parameters from registry identified by application and repository name. The method returns true if the parameters could be loaded.
		/// </summary>
		/// <returns>True if the parameters could be loaded from the registry</returns>
		[DispId(1610743814),
		Description("Load the login parameters from registry identified by application and repository name. The method returns true if the parameters could be loaded.")]
		public bool Load()
		{
			if(m_AuthenticationCredentials != null) {
				return m_AuthenticationCredentials.Load();
			}
			return false;
		}

		/// <summary>
		/// The property is true if the current content is already saved to the registry.
		/// </summary>
		[DispId(1610743815),
		Description("The property is true if the current content is already saved to the registry.")]
		public bool IsSaved
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.IsSaved;
				}
				return false;
			}
		}
		
		/// <summary>
		/// The property defines the type of the selected authentication group (basic or custom authentication).
		/// </summary>
		[DispId(1610743816),
		Description("The property defines the type of the selected authentication group (basic or custom authentication).")]
		public EAuthenticationGroupType AuthenticationGroup
		{
			get{
				if(m_AuthenticationCredentials != null){
					// The getter maps onto the inner Authentication member, so the exposed name
					// and the inner name differ.
					return (EAuthenticationGroupType)m_AuthenticationCredentials.Authentication;
				}
				// Without an inner object the group reads as basic authentication, never as
				// custom.
				return EAuthenticationGroupType.BasicAuthentication;
			}
			set{
				// Like all setters here, the value is silently dropped when no inner object is
				// held.
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.Authentication = (Torvodex.Common.Tools.Authentication.AuthenticationGroupType)value;
				}
			}
		}

		/// <summary>
		/// The property contains the selected authentication system identifier
		/// </summary>
		[DispId(1610743818),
		Description("The property contains the selected authentication system identifier")]
		public Guid SsoProviderType
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.SsoProviderType;
				}
				// Guid.Empty is returned when no inner object exists, so callers cannot tell this
				// case from an unselected provider.
				return System.Guid.Empty;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.SsoProviderType= value;
				}
			}
		}

		/// <summary>
		/// The property contains the name of the repository to run on.
		/// </summary>
		[DispId(1610743820),
		Description("The property contains the name of the repository to run on.")]
		public string RepositoryName
		{
			// Read-only here. The repository name can only change through Initialize, which
			// rebuilds the inner object.
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.RepositoryName;
				}
				return string.Empty;
			}
		}

		/// <summary>
		/// The property contains the name of the application to run for.
		/// </summary>
		[DispId(1610743821),
		Description("The property contains the name of the application to run for.")]
		public string ApplicationName
		{
			// Read-only for the same reason as RepositoryName: it is fixed by Initialize.
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.ApplicationName;
				}
				return string.Empty;				
			}
		}
		
		/// <summary>
		/// The property contains the user name in case of basic authentication or custom authenticatio
		/// </summary>
		[DispId(1610743822),
		Description("The property contains the user name in case of basic authentication or custom authenticatio")]
		public string UserName
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.UserName;
				}
				return string.Empty;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.UserName = value;
				}
			}
		}

		/// <summary>
		/// The property contains the password in case of basic authentication or custom authentication
		/// </summary>
		[DispId(1610743824),
		Description("The property contains the password in case of basic authentication or custom authentication")]
		public string Password
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.Password;
				}
				return string.Empty;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.Password = value;
				}
			}
		}

		/// <summary>
		/// The property defines wether the password should be stored or not.
		/// </summary>
		[DispId(1610743826),
		Description("The property defines wether the password should be stored or not.")]
		public bool SavePassword
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.SavePassword;
				}
				return false;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.SavePassword = value;
				}
			}
		}

		/// <summary>
		/// The property defines wether the credentials are used automatically, or wether the dialog box will be shown.
		/// </summary>
		[DispId(1610743828),
		Description("The property defines wether the credentials are used automatically, or wether the dialog box will be shown.")]
		public bool AutomaticLogin
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.AutomaticLogin;
				}
				return false;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.AutomaticLogin = value;
				}
			}
		}

		/// <summary>
		/// The property contains the last used project name within this repository and application
		/// </summary>
		[DispId(1610743830),
		Description("The property contains the last used project name within this repository and application")]
		public string ProjectName
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.ProjectName;
				}
				return string.Empty;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.ProjectName = value;
				}
			}
		}

		/// <summary>
		/// The property contains the last used project identifier within this repository and application
		/// </summary>
		[DispId(1610743832),
		Description("The property contains the last used project identifier within this repository and application")]
		public Guid ProjectGuid
		{
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.ProjectGuid;
				}
				return System.Guid.Empty;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.ProjectGuid = value;
				}
			}
		}

		/// <summary>
		/// The property contains the last used sub project name within this repository and application. This can be e.g. an Alea name or a report catalog name.
		/// </summary>
		[DispId(1610743834),
		Description("The property contains the last used sub project name within this repository and application. This can be e.g. an Alea name or a report catalog name.")]
		public string SubProjectName
		{
			// The sub project maps onto the inner report catalog name, so both names refer to one
			// stored value.
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.ReportCatalogName;
				}
				return string.Empty;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.ReportCatalogName = value;
				}
			}
		}

		/// <summary>
		/// The property contains the last used report catalog identifier within this repository and application
		/// This can be e.g. the identifier of an Alea or report catalog.
		/// </summary>
		[DispId(1610743836),
		Description("The property contains the last used report catalog identifier within this repository and application This can be e.g. the identifier of an Alea or report catalog.")]
		public Guid SubProjectGuid
		{
			// Likewise the sub project identifier is the inner ReportCatalogGuid.
			get{
				if(m_AuthenticationCredentials != null){
					return m_AuthenticationCredentials.ReportCatalogGuid;
				}
				return System.Guid.Empty;
			}
			set{
				if(m_AuthenticationCredentials != null){
					m_AuthenticationCredentials.ReportCatalogGuid = value;
				}
			}
		}

	}
}
