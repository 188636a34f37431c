/*
 * Declares the contracts of the repository configuration. These are the scopes a configuration can
 * live in with their display captions, and the database providers. The interfaces cover a
 * database, a registration, the registration collection, and a configuration with its log, log
 * service, links and administration access.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using Torvodex.Common.Tools;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// Where a configuration of repository registrations lives.
	/// </summary>
	public enum ConfigurationScope
	{
		User,
		Machine,
		Enterprise,
		Service,
		Global,
		Web,
		CommonObjectStores
	}

	public static class ConfigurationScopeExtensions
	{
		/// <summary>
		/// Service and CommonObjectStores get captions unlike their names. Global and any value
		/// outside the enum fall to the default and read "Global".
		/// </summary>
		public static string Caption(this ConfigurationScope scope)
		{
			switch (scope)
			{
				case ConfigurationScope.User: return "User";
				case ConfigurationScope.Machine: return "Machine";
				case ConfigurationScope.Enterprise: return "Enterprise";
				case ConfigurationScope.Service: return "Registration Service";
				case ConfigurationScope.Web: return "Web";
				case ConfigurationScope.CommonObjectStores: return "Repositories";
				default: return "Global";
			}
		}
	}

	/// <summary>
	/// Kind of database and client a repository database is reached with.
	/// </summary>
	public enum DatabaseProviderType
	{
		/// <summary>
		/// Values follow declaration order from 0, so inserting or reordering members changes the
		/// number of every later one.
		/// </summary>
		OleDB,
		SqlClient,
		OracleODP,
		SqlServer,
		MsSql,
		Oracle,
		OracleThin,
		MySql,
		SqlServer2000,
		ActiveDirectory,
		Odp,
		OracleDataDirect
	}

	public interface IRepositoryDatabase
	{
		string Name { get; set; }
		string Description { get; set; }
		DatabaseProviderType Type { get; set; }
		string ConnectionString { get; set; }
	}

	public interface IRepositoryRegistration
	{
		string Name { get; set; }
		string UniqueName { get; }
		string Description { get; set; }
		CultureInfo Culture { get; set; }
		bool UseRemoting { get; set; }
		string ComputerName { get; set; }
		int PortNumber { get; set; }
		string Tenant { get; set; }
		List<Guid> AuthenticationSystems { get; }
		List<DorverenBiApplication> Applications { get; }
		bool IsDefault { get; set; }
		Guid DefaultProject { get; set; }
		string DefaultProjectName { get; set; }
		Guid DefaultReportCatalog { get; set; }
		string DefaultReportCatalogName { get; set; }
		IRepositoryDatabase Database { get; }
		IRepositoryConfiguration Parent { get; }
		string Export();
	}

	public interface IRepositoryRegistrations : IEnumerable<IRepositoryRegistration>
	{
		int Count { get; }
		/// <summary>
		/// RepositoryRegistrations matches names ignoring case and returns null when none matches.
		/// </summary>
		IRepositoryRegistration this[string name] { get; }
		/// <summary>
		/// RepositoryRegistrations throws when a registration of the same name, ignoring case,
		/// already exists, and accepts only its own registration class.
		/// </summary>
		void Add(IRepositoryRegistration registration);
		void Remove(string name);
	}

	public interface IRepositoryConfiguration
	{
		ConfigurationScope Type { get; }
		string Name { get; set; }
		string Description { get; set; }
		string Source { get; set; }
		string FullSourcePath { get; }
		IRepositoryRegistrations Registrations { get; }
		Log Log { get; }
		LogService LogService { get; }
		Links Links { get; }
		bool HasAdministrationAccess { get; }
		string AdminUserName { get; }
		void SetAdministrationAccess(string user, string password);
		void ChangeAdministrationCredentials(string oldPassword, string newPassword);
		void Save();
		void Refresh();
		IRepositoryConfiguration Merge();
	}
}
