// Missing from the tree: pieces of the repository server library (AlnoLix.ServerLibrary, 078, and
// its AlnoLix.ServerAPI interfaces) that the snap-in's wizard pages and registration form call:
// connection-string builders, database administration for SQL Server and Oracle, and the sign-in
// validator's exception. They belong in 078; they stand here until 078 has them.
using System;
using System.Data.Common;
using System.Data.OracleClient;
using System.Data.SqlClient;
using AlnoLix.ServerAPI.Administration;
using AlnoLix.Tools;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.ServerAPI.Administration
{
	/// <summary>
	/// Administration handle for the SQL Server family of providers. In the implementation below,
	/// HostName queries over the connection that Init opens, so Init has to run first.
	/// </summary>
	public interface ISqlServerAdministration
	{
		/// <summary>Connects to the server, to the given database or to the default one.</summary>
		void Init(string databaseName);
		/// <summary>
		/// The name of the machine the server runs on, as the server reports it through
		/// SERVERPROPERTY('MachineName') in the implementation below.
		/// </summary>
		string HostName { get; }
		void Close();
	}

	/// <summary>
	/// Administration handle for every provider that is not in the SQL Server family.
	/// IsValidConnection opens the connection, and Close closes whatever connection it opened.
	/// </summary>
	public interface IOracleServerAdministration
	{
		/// <summary>
		/// throwOnError chooses between rethrowing the failure to open and returning false.
		/// </summary>
		bool IsValidConnection(bool throwOnError);
		void Close();
	}
}

namespace AlnoLix.ServerLibrary
{
	/// <summary>A repository database's connection string with its pool and timeout options.</summary>
	public class DWCoreConnectionStringBuilderBase : DbConnectionStringBuilder
	{
		/// <summary>
		/// Reads a key as text. A key that is absent gives an empty string rather than null, so the
		/// string properties below can be compared or measured without a null check.
		/// </summary>
		private string Get(string key)
		{
			object value;
			return TryGetValue(key, out value) ? Convert.ToString(value) : string.Empty;
		}

		/// <summary>
		/// Only "true" or "yes" (in any case) or "1" count as true. An absent key, "false", "0" or
		/// any other text is false. For example, "Pooling=YES" gives true and "Pooling=on" gives
		/// false.
		/// </summary>
		private bool GetBool(string key)
		{
			string value = Get(key);
			return value.Length > 0 && (string.Equals(value, "true", StringComparison.OrdinalIgnoreCase) || value == "1" || string.Equals(value, "yes", StringComparison.OrdinalIgnoreCase));
		}

		/// <summary>
		/// Each property maps to one connection-string key, and its setter writes through the
		/// indexer, which adds the key or replaces it. ConnectTimeout uses the key "Connection
		/// Timeout".
		/// </summary>
		public string DataSource { get { return Get("Data Source"); } set { this["Data Source"] = value; } }
		public string ConnectionLifetime { get { return Get("Connection Lifetime"); } set { this["Connection Lifetime"] = value; } }
		public string ConnectTimeout { get { return Get("Connection Timeout"); } set { this["Connection Timeout"] = value; } }
		/// <summary>
		/// The setter stores a bool, and Convert.ToString later renders it as "True" or "False".
		/// GetBool matches that case-insensitively, so a value written here reads back unchanged.
		/// </summary>
		public bool PersistSecurityInfo { get { return GetBool("Persist Security Info"); } set { this["Persist Security Info"] = value; } }
		public bool Enlist { get { return GetBool("Enlist"); } set { this["Enlist"] = value; } }
		public bool Pooling { get { return GetBool("Pooling"); } set { this["Pooling"] = value; } }
		public string IncrPoolSize { get { return Get("Incr Pool Size"); } set { this["Incr Pool Size"] = value; } }
		public string DecrPoolSize { get { return Get("Decr Pool Size"); } set { this["Decr Pool Size"] = value; } }
		public string MinPoolSize { get { return Get("Min Pool Size"); } set { this["Min Pool Size"] = value; } }
		public string MaxPoolSize { get { return Get("Max Pool Size"); } set { this["Max Pool Size"] = value; } }

		/// <summary>The connection string, with or without its password.</summary>
		public string ToString(bool withPassword)
		{
			if (withPassword) return ConnectionString;
			// The password is stripped from a separate builder, so this builder keeps it. Both
			// common spellings are removed. For example, "Data Source=x;User ID=u;Password=p"
			// comes back with only its Data Source and User ID entries.
			DbConnectionStringBuilder copy = new DbConnectionStringBuilder { ConnectionString = ConnectionString };
			copy.Remove("Password");
			copy.Remove("Pwd");
			return copy.ConnectionString;
		}
	}

	public static class DatabaseConnectionStringBuilder
	{
		/// <summary>
		/// Parses the text into a builder. A malformed connection string makes the ConnectionString
		/// setter throw an ArgumentException.
		/// </summary>
		public static DWCoreConnectionStringBuilderBase GetDataBaseConnectionStringBuilder(string connectionString, DatabaseProviderType providerType)
		{
			return new DWCoreConnectionStringBuilderBase { ConnectionString = connectionString };
		}
	}

	public static class Administration
	{
		/// <summary>The administration of the database server the connection string names.</summary>
		public static object DatabaseAdministration(DWCoreConnectionStringBuilderBase connectionString, DatabaseProviderType providerType, string databaseName)
		{
			// The five SQL Server family values, OleDB included, get SQL Server administration.
			// Every other provider type falls to the Oracle class. Either one receives the full
			// connection string, password included.
			switch (providerType)
			{
				case DatabaseProviderType.OleDB:
				case DatabaseProviderType.SqlClient:
				case DatabaseProviderType.SqlServer:
				case DatabaseProviderType.MsSql:
				case DatabaseProviderType.SqlServer2000:
					return new SqlServerAdministration(connectionString.ToString(true));
				default:
					return new OracleServerAdministration(connectionString.ToString(true));
			}
		}

		/// <summary>
		/// Keeps the connection string until Init. m_Connection stays null until then, and Close
		/// tolerates that.
		/// </summary>
		private sealed class SqlServerAdministration : ISqlServerAdministration
		{
			private readonly string m_ConnectionString;
			private SqlConnection m_Connection;

			public SqlServerAdministration(string connectionString)
			{
				m_ConnectionString = connectionString;
			}

			public void Init(string databaseName)
			{
				// Init works on a copy of the stored string and replaces the catalog only when a
				// name is given. A null or empty name keeps the string's own database.
				SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(m_ConnectionString);
				if (!string.IsNullOrEmpty(databaseName)) builder.InitialCatalog = databaseName;
				m_Connection = new SqlConnection(builder.ConnectionString);
				// Opening here means that an unreachable server or a rejected login throws from
				// Init itself.
				m_Connection.Open();
			}

			public string HostName
			{
				get
				{
					// Converting to nvarchar makes the scalar a string, so Convert.ToString
					// returns the name as the server gives it.
					using (SqlCommand cmd = new SqlCommand("SELECT CONVERT(nvarchar(128), SERVERPROPERTY('MachineName'))", m_Connection))
						return Convert.ToString(cmd.ExecuteScalar());
				}
			}

			public void Close()
			{
				// Calling Close before Init does nothing, because of the null check.
				if (m_Connection != null) m_Connection.Close();
			}
		}

		private sealed class OracleServerAdministration : IOracleServerAdministration
		{
			private readonly string m_ConnectionString;
			private OracleConnection m_Connection;

			public OracleServerAdministration(string connectionString)
			{
				m_ConnectionString = connectionString;
			}

			public bool IsValidConnection(bool throwOnError)
			{
				try
				{
					// Each call builds and opens a new connection and keeps it in m_Connection, so
					// that Close can close it.
					m_Connection = new OracleConnection(m_ConnectionString);
					m_Connection.Open();
					return true;
				}
				catch (Exception)
				{
					// When throwOnError is set, the failure is rethrown with its stack intact.
					// Otherwise any failure, a malformed connection string included, gives false.
					if (throwOnError) throw;
					return false;
				}
			}

			public void Close()
			{
				if (m_Connection != null) m_Connection.Close();
			}
		}
	}

	/// <summary>The sign-in was refused by the security validator (password expired, account locked …).</summary>
	[Serializable]
	public class SSOSecurityValidatorException : DWCoreException
	{
		public SSOSecurityValidatorException(string message) : base(message) { }
	}
}
