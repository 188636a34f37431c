// Stand-in for AlnoLix.SSO.SSOAuthentication, the client of the sign-in (SSO) service, which is
// not in the tree and not rebuilt. It signs on only the manual users of the repository's SSO
// store (table SsoManualUser: Name, Password, AccountDisabled) whose password matches the one
// stored; custom (provider) sign-on is refused, as no provider assembly runs here. A ticket it
// issues is kept in the table SsoTicket of that store, where the repository's login checks it;
// its text is the ticket as TicketFormatter writes it, with the days left of the password when
// the user's security settings limit its lifetime (else 99999).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Security;
using AlnoLix.Tools.Configuration;
using AlnoLix.Tools.SSO;
using Torvodex.Common.Tools.Authentication;
using Dorveren.BI.Repository.Sso;
using MySqlConnector;

namespace AlnoLix.SSO
{
	public class SSOAuthentication : IDisposable
	{
		private readonly string m_RepositoryName;
		private MySqlConnection m_Connection;
		private string m_ConnectionString;

		/// <summary>Signs on at the repository registered under this name in the configuration.</summary>
		public SSOAuthentication(string repositoryName)
		{
			m_RepositoryName = repositoryName;
			foreach (IRepositoryConfiguration configuration in DWCoreConfiguration.Singleton.Configurations)
			{
				IRepositoryRegistration registration = configuration.Registrations[repositoryName];
				if (registration != null && registration.Database != null)
				{
					m_ConnectionString = registration.Database.ConnectionString;
					m_Connection = new MySqlConnection(m_ConnectionString);
					return;
				}
			}
			throw new ArgumentException("No repository '" + repositoryName + "' is registered.", "repositoryName");
		}

		/// <summary>Signs on at the database of the given registration.</summary>
		public SSOAuthentication(IRepositoryRegistration registration, bool unused)
			: this(registration.Database.ConnectionString, registration.Database.Type)
		{
		}

		public SSOAuthentication(string connectionString, DatabaseProviderType providerType)
			: this(connectionString, providerType, false)
		{
		}

		public SSOAuthentication(string connectionString, DatabaseProviderType providerType, bool unused)
		{
			m_RepositoryName = string.Empty;
			m_ConnectionString = connectionString;
			m_Connection = new MySqlConnection(connectionString);
		}

		private MySqlCommand Command(string sql, params object[] values)
		{
			if (m_Connection.State != ConnectionState.Open)
				m_Connection.Open();
			MySqlCommand cmd = new MySqlCommand(sql, m_Connection);
			for (int i = 0; i < values.Length; i++)
				cmd.Parameters.AddWithValue("@p" + i, values[i]);
			return cmd;
		}

		/// <summary>The id of the manual user when name and password match and the account is enabled; else refused.</summary>
		private object Check(string userName, string password)
		{
			int lifeTime;
			return Check(userName, password, out lifeTime);
		}

		private object Check(string userName, string password, out int passwordLifeTime)
		{
			using (MySqlCommand cmd = Command("SELECT ID, Password, AccountDisabled, PasswordDate, PasswordLifetimeCheckDisabled, UserSecurity FROM SsoManualUser WHERE Name=@p0 AND (StampStatus & 4)=0", userName))
			using (MySqlDataReader dr = cmd.ExecuteReader())
			{
				if (dr.Read() && !dr.IsDBNull(1) && dr.GetString(1) == (password ?? string.Empty)
					&& (dr.IsDBNull(2) || !dr.GetBoolean(2)))
				{
					passwordLifeTime = 99999;
					if (!dr.IsDBNull(3) && (dr.IsDBNull(4) || !dr.GetBoolean(4)) && !dr.IsDBNull(5))
					{
						UserSecurity security = new UserSecurity();
						security.Deserialize(dr.GetString(5));
						if (security.MaximumPasswordLifeTime.HasValue && security.MaximumPasswordLifeTime.Value > 0)
							passwordLifeTime = Math.Max(0, security.MaximumPasswordLifeTime.Value - (DateTime.Now - dr.GetDateTime(3)).Days);
					}
					return dr.GetValue(0);
				}
			}
			throw new SecurityException("Sign-on of '" + userName + "' refused.");
		}

		/// <summary>How long a ticket is valid.</summary>
		private const int TICKET_MINUTES = 60;

		private string NewTicket(string userName)
		{
			return NewTicket(userName, 99999);
		}

		private string NewTicket(string userName, int passwordLifeTime)
		{
			DateTime created = DateTime.UtcNow;
			string ticket = TicketFormatter.Serialize(new AuthenticationTicket(Guid.NewGuid().ToString("N").Substring(0, 16), TICKET_MINUTES,
				created.AddTicks(-(created.Ticks % TimeSpan.TicksPerSecond)), m_RepositoryName, userName, string.Empty, new string[0], passwordLifeTime, new string[0]));
			using (MySqlCommand cmd = Command("INSERT INTO SsoTicket (Ticket, UserName, Expires) VALUES (@p0, @p1, @p2)", ticket, userName, DateTime.Now.AddMinutes(TICKET_MINUTES)))
				cmd.ExecuteNonQuery();
			return ticket;
		}

		public string Login(string userName, string password, string applicationContext)
		{
			int passwordLifeTime;
			Check(userName, password, out passwordLifeTime);
			return NewTicket(userName, passwordLifeTime);
		}

		/// <summary>The culture of the texts of the sign-on.</summary>
		public string Culture { get; set; }

		/// <summary>Signs on with the credentials a login control took: manual users through the basic provider, others through theirs.</summary>
		public string Login(AuthenticationCredentials credentials, string applicationContext)
		{
			if (credentials.SsoProviderType != Guid.Empty)
				throw new SecurityException("No SSO provider runs here: custom sign-on refused.");
			return Login(credentials.UserName, credentials.Password, applicationContext);
		}

		/// <summary>The providers a login control offers, as the repository lists them.</summary>
		public COSLoginControlProviders COSLoginControlProviders
		{
			get { return AlnoLix.Tree.Root.GetCOSLoginControlProviders(m_ConnectionString, DatabaseProviderType.MySql); }
		}

		public COSLoginControlProviders GetCOSLoginControlProviders(string culture)
		{
			Culture = culture;
			return COSLoginControlProviders;
		}

		public string LoginAndChangePassword(string userName, string oldPassword, string newPassword)
		{
			object id = Check(userName, oldPassword);
			using (MySqlCommand cmd = Command("UPDATE SsoManualUser SET Password=@p0, PasswordDate=@p1 WHERE ID=@p2", newPassword, DateTime.Now, id))
				cmd.ExecuteNonQuery();
			return NewTicket(userName);
		}

		public bool LoginAndDisableAccount(string userName, string password)
		{
			object id = Check(userName, password);
			using (MySqlCommand cmd = Command("UPDATE SsoManualUser SET AccountDisabled=1 WHERE ID=@p0", id))
				return cmd.ExecuteNonQuery() > 0;
		}

		public string LoginCustom(ISsoProviderInformation provider, string applicationContext)
		{
			throw new SecurityException("No SSO provider runs here: custom sign-on refused.");
		}

		public string LoginCustom(ISsoProviderInformation provider, string userName, string password, string[] additionalParameters, string applicationContext)
		{
			throw new SecurityException("No SSO provider runs here: custom sign-on refused.");
		}

		/// <summary>The SSO providers that report themselves: none here.</summary>
		public ISsoProviderInformations GetSsoProviderInformations()
		{
			return new ProviderList();
		}

		public void Close()
		{
			if (m_Connection != null)
				m_Connection.Close();
		}

		public void Dispose()
		{
			if (m_Connection != null)
				m_Connection.Dispose();
			m_Connection = null;
		}

		private sealed class ProviderList : ISsoProviderInformations
		{
			private readonly List<ISsoProviderInformation> m_List = new List<ISsoProviderInformation>();

			public int Count { get { return m_List.Count; } }

			public ISsoProviderInformation this[int index] { get { return m_List[index]; } }

			public IEnumerator GetEnumerator()
			{
				return m_List.GetEnumerator();
			}
		}
	}
}
