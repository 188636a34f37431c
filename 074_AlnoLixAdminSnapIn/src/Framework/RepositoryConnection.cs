// Missing from the tree: the snap-in's connection to one registered repository: the registration,
// the sign-in (SSO provider, user, password) and, once logged in, the repository tree (080 Root).
using System;
using System.Collections.Generic;
using AlnoLix.SSO;
using AlnoLix.Tools.Configuration;
using Dorveren.BI.Repository.Sso;

namespace AlnoLix.Admin.SnapIn
{
	public class RepositoryConnection
	{
		private AlnoLix.Tree.Root m_Root;

		public RepositoryConnection(IRepositoryRegistration commonObjectStore, Guid ssoProviderID, string userName, string password)
		{
			CommonObjectStore = commonObjectStore;
			SsoProviderID = ssoProviderID;
			UserName = userName;
			Password = password;
		}

		public IRepositoryRegistration CommonObjectStore { get; private set; }
		public Guid SsoProviderID { get; set; }
		public string UserName { get; set; }
		public string Password { get; set; }
		public bool SavePassword { get; set; }
		public string Ticket { get; private set; }

		public DatabaseProviderType DatabaseProviderType
		{
			get { return CommonObjectStore.Database.Type; }
		}

		public string ConnectionString
		{
			get { return CommonObjectStore.Database.ConnectionString; }
		}

		public bool Connected
		{
			get { return m_Root != null && m_Root.Connected; }
		}

		/// <summary>The repository tree while connected.</summary>
		public AlnoLix.Tree.Root Root
		{
			get { return m_Root; }
		}

		/// <summary>Signs in at the repository's SSO store and opens the repository as that user.</summary>
		public void RegistrationLogin()
		{
			using (SSOAuthentication auth = new SSOAuthentication(ConnectionString, DatabaseProviderType))
			{
				if (SsoDefinition.GetProvider(SsoProviderID) == SsoDefinition.Provider.Manual)
					Ticket = auth.Login(UserName, Password, string.Empty);
				else
					Ticket = auth.LoginCustom(FindProvider(auth), UserName, Password, new string[0], string.Empty);
			}
			AlnoLix.Tree.Root root = new AlnoLix.Tree.Root();
			root.Connect(ConnectionString, UserName);
			m_Root = root;
		}

		private ISsoProviderInformation FindProvider(SSOAuthentication auth)
		{
			foreach (ISsoProviderInformation provider in auth.GetSsoProviderInformations())
				if (provider.ProviderType == SsoProviderID)
					return provider;
			return null;
		}

		public void LogOut()
		{
			if (m_Root != null)
				m_Root.Close();
			m_Root = null;
			Ticket = null;
		}

		/// <summary>
		/// Writes the sign-in systems of the repository (the built-in one and the providers the SSO
		/// store reports) into the registration; with save, the configuration is saved too.
		/// </summary>
		public void UpdateAuthenticationSystems(bool save)
		{
			List<Guid> systems = CommonObjectStore.AuthenticationSystems;
			systems.Clear();
			systems.Add(Guid.Empty);
			using (SSOAuthentication auth = new SSOAuthentication(ConnectionString, DatabaseProviderType))
				foreach (ISsoProviderInformation provider in auth.GetSsoProviderInformations())
					if (!systems.Contains(provider.ProviderType))
						systems.Add(provider.ProviderType);
			if (save && CommonObjectStore.Parent != null)
				CommonObjectStore.Parent.Save();
		}

		/// <summary>Takes over the registration and, with takeConnection, the open repository of another connection.</summary>
		public void InitializeFrom(RepositoryConnection other, bool takeConnection)
		{
			IRepositoryRegistration cos = other.CommonObjectStore;
			CommonObjectStore.Name = cos.Name;
			CommonObjectStore.Description = cos.Description;
			CommonObjectStore.Culture = cos.Culture;
			CommonObjectStore.UseRemoting = cos.UseRemoting;
			CommonObjectStore.ComputerName = cos.ComputerName;
			CommonObjectStore.PortNumber = cos.PortNumber;
			CommonObjectStore.Database.Type = cos.Database.Type;
			CommonObjectStore.Database.ConnectionString = cos.Database.ConnectionString;
			if (takeConnection)
			{
				LogOut();
				m_Root = other.m_Root;
				Ticket = other.Ticket;
				other.m_Root = null;
			}
		}

		public bool DidAuthenticationInfoChange(Guid ssoProviderID, string userName, string password)
		{
			return ssoProviderID != SsoProviderID
				|| !string.Equals(userName, UserName, StringComparison.OrdinalIgnoreCase)
				|| password != Password;
		}
	}
}
