using System;
using System.Collections.Generic;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.ServerConnect
{
	/// <summary>
	/// Connects to a repository, given by the name under which it is registered in the
	/// configuration (DWCoreConfiguration) or by its connection string, and hands out its data
	/// object.
	/// </summary>
	public class DWCoreDataConnect
	{
		private readonly string m_ConnectionString;

		public DWCoreDataConnect(string repositoryName)
		{
			foreach (IRepositoryConfiguration configuration in DWCoreConfiguration.Singleton.Configurations)
			{
				IRepositoryRegistration registration = configuration.Registrations[repositoryName];
				if (registration != null && registration.Database != null)
				{
					m_ConnectionString = registration.Database.ConnectionString;
					return;
				}
			}
			throw new ArgumentException("No repository '" + repositoryName + "' is registered.", "repositoryName");
		}

		public DWCoreDataConnect(string connectionString, DatabaseProviderType providerType)
		{
			m_ConnectionString = connectionString;
		}

		/// <summary>A new data object on the repository, acting for the current user.</summary>
		public IDWCoreDataObject GetDataObject()
		{
			return new DWDataProvider(m_ConnectionString, Environment.UserName);
		}
	}
}
