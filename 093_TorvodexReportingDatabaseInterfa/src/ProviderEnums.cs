namespace Torvodex.Reporting.DatabaseInterfaces
{
	/// <summary>
	/// Metody sprawdzaj¹ce poprawnoœæ parametrów produktu (driver, wersja)
	/// </summary>
	public sealed class ProviderEnums
	{
		/// <summary>
		/// Czy typ integacji ze œrodowiskiem analitycznym jest odpowiedni dla produktu
		/// </summary>
		/// <param name="provider">Produkt</param>
		/// <param name="driver">Typ integracji</param>
		/// <returns>Czy jest poprawny</returns>
		public static bool IsCompatible(ProviderType provider, ProviderDriver driver)
		{
			// Alea also accepts Native; Relational needs a concrete driver, and DataLink and BIS
			// accept only Unknown.
			switch (provider)
			{
				case ProviderType.Alea:
					return driver == ProviderDriver.Native || driver == ProviderDriver.Unknown || driver == ProviderDriver.XMLA;
				case ProviderType.AS:
				case ProviderType.Sap:
				case ProviderType.TM1:
				case ProviderType.MPC:
					return driver == ProviderDriver.Unknown || driver == ProviderDriver.XMLA;
				case ProviderType.Relational:
					return driver == ProviderDriver.ADONET || driver == ProviderDriver.ODBC || driver == ProviderDriver.OLEDB || driver == ProviderDriver.Custom;
				case ProviderType.DataLink:
				case ProviderType.BIS:
					return driver == ProviderDriver.Unknown;
				default:
					return false;
			}
		}

		/// <summary>
		/// Czy wersja jest odpowiednia dla produktu
		/// </summary>
		/// <param name="provider">Produkt</param>
		/// <param name="version">Wersja produktu</param>
		/// <returns>Czy jest poprawny</returns>
		public static bool IsCompatible(ProviderType provider, ServerVersion version)
		{
			// Only AS and providers without versions accept Unknown; AS2000 does not pass for AS.
			switch (provider)
			{
				case ProviderType.Alea:
					return version == ServerVersion.Alea10 || version == ServerVersion.Alea103 || version == ServerVersion.Alea1031;
				case ProviderType.AS:
					return version == ServerVersion.Unknown || version == ServerVersion.AS2005 || version == ServerVersion.AS2008;
				case ProviderType.BIS:
					return version == ServerVersion.BIS11 || version == ServerVersion.BIS12;
				case ProviderType.MPC:
					return version == ServerVersion.MPC10 || version == ServerVersion.MPC102;
				default:
					return version == ServerVersion.Unknown;
			}
		}

		/// <summary>
		/// Czy wersja obecna spe³nia wymagania co do wersji granicznej produktu
		/// </summary>
		/// <param name="provider">Produkt</param>
		/// <param name="versionCurrent">Wersja obecna</param>
		/// <param name="versionThreshold">Wersja graniczna</param>
		/// <returns>Czy jawersja obecna jest poprawnaa</returns>
		public static bool IsCompatible(ProviderType provider, ServerVersion versionCurrent, ServerVersion versionThreshold)
		{
			// For AS, a threshold of Unknown, AS2005 or AS2008 orders the versions; a threshold
			// such as AS2000 falls through to an exact match.
			if (provider == ProviderType.AS)
			{
				switch (versionThreshold)
				{
					case ServerVersion.Unknown:
						return versionCurrent == ServerVersion.Unknown ||
							   versionCurrent == ServerVersion.AS2005 ||
							   versionCurrent == ServerVersion.AS2008;
					case ServerVersion.AS2005:
						return versionCurrent == ServerVersion.AS2005 ||
							   versionCurrent == ServerVersion.AS2008;
					case ServerVersion.AS2008:
						return versionCurrent == ServerVersion.AS2008;
				}
			}
			return versionCurrent == versionThreshold;
		}
	}
}
