// Stand-in for AlnoLix.SSO.SSOAuthentication, the client of the sign-in (SSO) service, which is
// not in the tree and not rebuilt. It signs on only the manual users of the repository's SSO
// store (table SsoManualUser: Name, Password, AccountDisabled) whose password matches the one
// stored; custom (provider) sign-on is refused, as no provider assembly runs here. A ticket it
// issues is kept in the table SsoTicket of that store, where the repository's login checks it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Security;
using AlnoLix.Tools.Configuration;
using Dorveren.BI.Repository.Sso;
using MySqlConnector;

namespace AlnoLix.SSO
{
	public class SSOAuthentication : IDisposable
	{
		private readonly string m_RepositoryName;
		private MySqlConnection m_Connection;

		/// <summary>Signs on at the repository registered under this name in the configuration.</summary>
		public SSOAuthentication(string repositoryName)
		{
			m_RepositoryName = repositoryName;
			foreach (IRepositoryConfiguration configuration in DWCoreConfiguration.Singleton.Configurations)
			{
				IRepositoryRegistration registration = configuration.Registrations[repositoryName];
				if (registration != null && registration.Database != null)
				{
					m_Connection = new MySqlConnection(registration.Database.ConnectionString);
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
			using (MySqlCommand cmd = Command("SELECT ID, Password, AccountDisabled FROM SsoManualUser WHERE Name=@p0 AND (StampStatus & 4)=0", userName))
			using (MySqlDataReader dr = cmd.ExecuteReader())
			{
				if (dr.Read() && !dr.IsDBNull(1) && dr.GetString(1) == (password ?? string.Empty)
					&& (dr.IsDBNull(2) || !dr.GetBoolean(2)))
					return dr.GetValue(0);
			}
			throw new SecurityException("Sign-on of '" + userName + "' refused.");
		}

		/// <summary>How long a ticket is valid.</summary>
		private const int TICKET_MINUTES = 60;

		private string NewTicket(string userName)
		{
			string ticket = Convert.ToBase64String(Guid.NewGuid().ToByteArray());
			using (MySqlCommand cmd = Command("INSERT INTO SsoTicket (Ticket, UserName, Expires) VALUES (@p0, @p1, @p2)", ticket, userName, DateTime.Now.AddMinutes(TICKET_MINUTES)))
				cmd.ExecuteNonQuery();
			return ticket;
		}

		public string Login(string userName, string password, string applicationContext)
		{
			Check(userName, password);
			return NewTicket(userName);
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
