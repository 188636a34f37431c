using System;
using AlnoLix.ServerAPI.Data;
using AlnoLix.Tools;
using Dorveren.BI.Repository.Sso;
using MySqlConnector;
using Torvodex.Common.Tools.Authentication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// The root object of the tree: the session on one repository database, with the class
	/// factory, the object cache and the entry collections.
	/// </summary>
	public sealed class Root
	{
		private readonly ClassFactoryManager m_FactoryManager;
		private readonly CacheManager m_CacheManager = new CacheManager();
		private DWDataProvider m_Data;
		private Guid m_CosID = Guid.Empty;
		private bool m_AllowSetterToRefreshMember = true;
		private bool m_IndexerThrowsException;
		private Projects m_Projects;
		private Permissions m_Permissions;
		private Settings m_Settings;
		private DatabaseProviders m_DatabaseProviders;
		private AuthorizationObjects m_AuthorizationObjects;
		private SsoManagement m_SsoManagement;
		private string m_Ticket = string.Empty;

		public Root()
		{
			m_FactoryManager = new ClassFactoryManager(this);
		}

		/// <summary>Opens the repository database given by its connection string.</summary>
		public Root(string connectionString)
			: this()
		{
			Connect(connectionString, Environment.UserName);
		}

		/// <summary>Connects to the repository as the given actor (written in the stamps).</summary>
		public void Connect(string connectionString, string actor)
		{
			if (m_Data != null)
				m_Data.Close();
			m_Data = new DWDataProvider(connectionString, actor);
			m_CosID = m_Data.CosID();
			m_Ticket = string.Empty;
			m_CacheManager.Clear();
		}

		/// <summary>
		/// Connects to the repository with a ticket that the sign-in service issued; the session
		/// then acts for the ticket's user. False (and not connected) when the ticket is unknown or
		/// has expired.
		/// </summary>
		public bool Login(string connectionString, string ticket, string culture)
		{
			Connect(connectionString, null);
			if (!m_Data.Login(string.Empty, ticket, culture))
			{
				Close();
				return false;
			}
			m_Ticket = ticket;
			return true;
		}

		/// <summary>The sign-on ticket the session logged on with (empty when it connected as an actor).</summary>
		public string Ticket { get { return m_Ticket; } }

		public void Close()
		{
			if (m_Data != null)
				m_Data.Close();
			m_Data = null;
			m_CacheManager.Clear();
		}

		public ClassFactoryManager Factory { get { return m_FactoryManager; } }
		internal CacheManager Cache { get { return m_CacheManager; } }
		internal DWDataProvider Data { get { return m_Data; } }

		public bool Connected { get { return m_Data != null; } }

		/// <summary>The unique id of the repository (empty when not connected).</summary>
		public Guid CosID { get { return Connected ? m_CosID : Guid.Empty; } }

		/// <summary>Whether a property setter first loads the object (OnAccess).</summary>
		public bool AllowSetterToRefreshMember
		{
			get { return m_AllowSetterToRefreshMember; }
			set { m_AllowSetterToRefreshMember = value; }
		}

		/// <summary>Whether a collection indexer throws for a missing member instead of returning null.</summary>
		public bool IndexerThrowsException
		{
			get { return m_IndexerThrowsException; }
			set { m_IndexerThrowsException = value; }
		}

		/// <summary>The authorization object of the user working on the repository (the actor).</summary>
		public AuthorizationObject User()
		{
			if (!Connected)
				return null;
			return AuthorizationObjects[m_Data.Actor];
		}

		/// <summary>Whether the session's user holds a repository permission (directly or through a repository role).</summary>
		public bool GetInheritedPermission(Guid PermissionID)
		{
			if (!Connected)
				return false;
			return m_Data.HasPermission(PermissionID.ToString().ToUpper());
		}

		/// <summary>
		/// The sign-in providers of the repository in the given database, for a login control: the
		/// built-in one (empty ID) first, then those registered in its SSO store. The repository is
		/// reached on MariaDB whatever provider type its registration names.
		/// </summary>
		/// <exception cref="DWCoreMissingRepositoryException">The database holds no repository.</exception>
		/// <exception cref="DWCoreNotSupportedDatabaseVersionException">The repository has no SSO store yet.</exception>
		public static COSLoginControlProviders GetCOSLoginControlProviders(string connectionString, AlnoLix.Tools.Configuration.DatabaseProviderType type)
		{
			using (MySqlConnection connection = new MySqlConnection(connectionString))
			{
				connection.Open();
				if (!TableExists(connection, "CosInfo"))
					throw new DWCoreMissingRepositoryException("The database '" + connection.Database + "' holds no repository.");
				if (!TableExists(connection, "SsoProvider"))
					throw new DWCoreNotSupportedDatabaseVersionException("The repository in the database '" + connection.Database + "' has a version without sign-in providers.");

				COSLoginControlProviders providers = new COSLoginControlProviders();
				providers.Add(new COSLoginControlProvider(Guid.Empty, SsoDefinition.GetProviderName(SsoDefinition.Provider.Manual), true));
				using (MySqlCommand cmd = new MySqlCommand("SELECT SSOType, Path FROM SsoProvider WHERE (StampStatus & @p0)=0 ORDER BY Path", connection))
				{
					cmd.Parameters.AddWithValue("@p0", (int)AlnoLix.ServerAPI.Database.EObjectStatus.Deleted);
					using (MySqlDataReader dr = cmd.ExecuteReader())
					{
						while (dr.Read())
						{
							if (dr.IsDBNull(0))
								continue;
							Guid providerType = new Guid(dr.GetValue(0).ToString());
							SsoDefinition.Provider provider = SsoDefinition.GetProvider(providerType);
							string name = SsoDefinition.GetProviderName(provider);
							if (name.Length == 0)
								name = dr.IsDBNull(1) ? providerType.ToString() : dr.GetString(1);
							providers.Add(new COSLoginControlProvider(providerType, name,
								provider == SsoDefinition.Provider.Manual || provider == SsoDefinition.Provider.Ldap));
						}
					}
				}
				return providers;
			}
		}

		/// <summary>
		/// The sign-in providers registered in the SSO store of the repository registered under
		/// this name, without the built-in one.
		/// </summary>
		/// <exception cref="DWCoreMissingRepositoryException">No repository is registered under the name.</exception>
		public static ISsoProviderInformations GetCustomSsoProviders(string repository)
		{
			AlnoLix.Tools.Configuration.IRepositoryRegistration registration = AlnoLix.Tools.Configuration.DWCoreConfiguration.Singleton.GetRepositoryRegistration(repository);
			if (registration == null || registration.Database == null)
				throw new DWCoreMissingRepositoryException("No repository '" + repository + "' is registered.");
			RepositorySsoProviders providers = new RepositorySsoProviders();
			foreach (COSLoginControlProvider provider in GetCOSLoginControlProviders(registration.Database.ConnectionString, registration.Database.Type))
			{
				if (provider.ProviderType != Guid.Empty)
					providers.Add(new RepositorySsoProvider(provider.ProviderType, provider.Name, provider.NeedsPassword));
			}
			return providers;
		}

		private static bool TableExists(MySqlConnection connection, string table)
		{
			using (MySqlCommand cmd = new MySqlCommand("SELECT COUNT(*) FROM information_schema.tables WHERE table_schema=DATABASE() AND table_name=@p0", connection))
			{
				cmd.Parameters.AddWithValue("@p0", table);
				return Convert.ToInt32(cmd.ExecuteScalar()) > 0;
			}
		}

		#region transactions
		public void BeginTransaction()
		{
			m_Data.BeginTransaction();
		}

		/// <summary>Begins a transaction over the objects of the given types (one transaction on the repository connection).</summary>
		public void BeginTransaction(string objectType)
		{
			BeginTransaction(new string[] { objectType });
		}

		public void BeginTransaction(string[] objectTypes)
		{
			BeginTransaction();
		}

		public void CommitTransaction()
		{
			m_Data.CommitTransaction();
		}

		public void RollbackTransaction()
		{
			m_Data.RollbackTransaction();
		}

		public bool InTransaction { get { return m_Data != null && m_Data.InTransaction; } }
		#endregion

		#region entry collections
		public SsoManagement SsoManagement
		{
			get
			{
				if (m_SsoManagement == null)
					m_SsoManagement = new SsoManagement(this);
				return m_SsoManagement;
			}
		}

		public Projects Projects
		{
			get
			{
				if (m_Projects == null)
				{
					m_Projects = Factory.CreateProjects(null, false);
					m_Projects.Init(string.Empty);
				}
				return m_Projects;
			}
		}

		public Permissions Permissions
		{
			get
			{
				if (m_Permissions == null)
				{
					m_Permissions = Factory.CreatePermissions(null, false);
					m_Permissions.Init(string.Empty);
				}
				return m_Permissions;
			}
		}

		public Settings Settings
		{
			get
			{
				if (m_Settings == null)
				{
					m_Settings = Factory.CreateSettings(null, false);
					m_Settings.Init(string.Empty);
				}
				return m_Settings;
			}
		}

		public DatabaseProviders DatabaseProviders
		{
			get
			{
				if (m_DatabaseProviders == null)
				{
					m_DatabaseProviders = Factory.CreateDatabaseProviders(null, false);
					m_DatabaseProviders.Init(string.Empty);
				}
				return m_DatabaseProviders;
			}
		}

		public AuthorizationObjects AuthorizationObjects
		{
			get
			{
				if (m_AuthorizationObjects == null)
				{
					m_AuthorizationObjects = Factory.CreateAuthorizationObjects(null, false);
					m_AuthorizationObjects.Init(string.Empty);
				}
				return m_AuthorizationObjects;
			}
		}
		#endregion
	}
}
