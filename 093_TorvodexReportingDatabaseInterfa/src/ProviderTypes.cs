namespace Torvodex.Reporting.DatabaseInterfaces
{
	/// <summary>The product behind a database alias.</summary>
	public enum ProviderType
	{
		Unknown,
		AS,
		Alea,
		BIS,
		MPC,
		Sap,
		TM1,
		Relational,
		DataLink,
		// Older access paths the view executor tells apart: ADOMD, ADOMD.NET client (Analysis
		// Services), OLE DB for OLAP, Dundas and relational OLAP.
		Adomd,
		AdomdClient,
		Olap,
		Dundas,
		Rlap
	}

	/// <summary>How the product is reached.</summary>
	public enum ProviderDriver
	{
		Unknown,
		XMLA,
		OLEDB,
		ODBC,
		ADONET,
		Native,
		Custom,
		/// <summary>Alea's own network protocol.</summary>
		Alea,
		/// <summary>Alea's remote-access driver.</summary>
		RA,
		/// <summary>Alea over TCP (its own network protocol, as the alias dialogs name it).</summary>
		ALEA_OVER_TCP = Alea,
		/// <summary>Alea loaded into the client's process.</summary>
		ALEA_IN_PROCESS,
		/// <summary>Analysis Services reached through the SQL Server client (its HTTPS data pump takes certificates).</summary>
		Microsoft_SQL_Server
	}

	/// <summary>Version of the product's server.</summary>
	public enum ServerVersion
	{
		Unknown,
		AS2000,
		AS2005,
		AS2008,
		SQLServer2005 = AS2005,
		Alea10,
		Alea103,
		Alea1031,
		BIS11,
		BIS12,
		MPC10,
		MPC102
	}

	/// <summary>How a value written back to a consolidated cell is spread over its leaves.</summary>
	public enum WritecellsDistribution
	{
		NoDistribution,
		Equal,
		Weighted,
		Absolute,
		ExternalWeighted,
		ExternalWeightedBasic
	}
}
