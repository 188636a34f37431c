using System;

namespace Torvodex.Reporting.DatabaseInterfaces
{
	/// <summary>
	/// Opisuje interfejs dostepu do bazy dancych: rodzaj serwera i wersje.
	/// </summary>
	public sealed class DatabaseDescriptor
	{
		#region Public Constructors
		/// <summary>
		/// Konstruktor
		/// </summary>
		/// <param name="_provider">rodzaj dostawcy</param>
		/// <param name="_version">wersja dostawcy (nie jest sprawdzane dopasowanie rodzaju i wersji)</param>
		public DatabaseDescriptor(ProviderType _provider, ServerVersion _version)
		{
			provider = _provider;
			version = _version;
		}

		/// <summary>
		/// Konstruktor
		/// </summary>
		/// <param name="_provider">rodzaj dostawcy</param>
		/// <param name="_driver">driver dostawcy (nie jest sprawdzana kompatybilność)</param>
		public DatabaseDescriptor(ProviderType _provider, ProviderDriver _driver)
		{
			provider = _provider;
			driver = _driver;
		}

		/// <summary>
		/// Konstruktor
		/// </summary>
		/// <param name="_provider">rodzaj dostawcy</param>
		/// <param name="_driver">driver dostawcy (nie jest sprawdzana kompatybilność)</param>
		/// <param name="_version">wersja dostawcy (nie jest sprawdzane dopasowanie rodzaju i wersji)</param>
		public DatabaseDescriptor(ProviderType _provider, ProviderDriver _driver, ServerVersion _version)
		{
			provider = _provider;
			driver = _driver;
			version = _version;
		}
		#endregion

		#region Public Properties
		/// <summary>
		/// Rodzaj dostawcy
		/// </summary>
		public ProviderType Provider
		{
			get { return provider; }
		}

		/// <summary>
		/// Wersja serwera bazy danych (nadpisuje ew. wersję podaną w Provider)
		/// </summary>
		public ServerVersion Version
		{
			get { return version; }
		}

		/// <summary>
		/// Driver serwera bazy danych
		/// </summary>
		public ProviderDriver Driver
		{
			get { return driver; }
		}

		/// <summary>
		/// Czy interface jest SAP
		/// </summary>
		public bool IsSAP
		{
			get { return provider == ProviderType.Sap; }
		}

		public bool IsAS
		{
			get { return provider == ProviderType.AS || provider == ProviderType.Adomd || provider == ProviderType.AdomdClient; }
		}

		/// <summary>
		/// Czy interface jest MSAS2000
		/// </summary>
		public bool IsAS2000
		{
			get { return provider == ProviderType.AS && version == ServerVersion.AS2000; }
		}

		/// <summary>
		/// Czy interface jest MSAS2005
		/// </summary>
		public bool IsAS2005
		{
			get { return provider == ProviderType.AS && version == ServerVersion.AS2005; }
		}

		/// <summary>
		/// Czy interface jest MSAS2008
		/// </summary>
		public bool IsAS2008
		{
			get { return provider == ProviderType.AS && version == ServerVersion.AS2008; }
		}

		/// <summary>
		/// Czy interface jest BIS11
		/// </summary>
		public bool IsBIS11
		{
			get { return provider == ProviderType.BIS && version == ServerVersion.BIS11; }
		}

		/// <summary>
		/// Czy interface jest BIS12
		/// </summary>
		public bool IsBIS12
		{
			get { return provider == ProviderType.BIS && version == ServerVersion.BIS12; }
		}

		/// <summary>
		/// Czy interface jest Alea10
		/// </summary>
		public bool IsAlea10
		{
			get { return provider == ProviderType.Alea && version == ServerVersion.Alea10; }
		}

		/// <summary>
		/// Porównuje wersję serwera bazy danych z wersją graniczną (np. w celu odrożnienia różnych wariantów MSAS).
		/// </summary>
		/// <param name="versionThreshold">wersja graniczna</param>
		/// <returns>czy wersja obecna jest zgodna (traktowana jako nowsza lub równa).</returns>
		public bool IsCompatible(ServerVersion versionThreshold)
		{
			return ProviderEnums.IsCompatible(provider, version, versionThreshold);
		}

		#endregion

		#region Private Fields
		/// <summary>
		/// RTF: Field
		/// </summary>
		private ProviderType provider = ProviderType.Unknown;

		/// <summary>
		/// RTF: Field
		/// </summary>
		private ProviderDriver driver = ProviderDriver.Unknown;

		/// <summary>
		/// RTF: Field
		/// </summary>
		private ServerVersion version = ServerVersion.Unknown;

		/// <summary>
		/// A version that does not fit the provider is ignored without any error and leaves the
		/// current one in place.
		/// </summary>
		public void setVersion(ServerVersion value)
		{
			if (ProviderEnums.IsCompatible(provider, value))
			{
				version = value;
			}
		}
		#endregion
	}
}
