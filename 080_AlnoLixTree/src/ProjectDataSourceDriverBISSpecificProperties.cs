/*
 * Holds the connection settings for a BIS data source driver and converts them to and from XML.
 * The settings are a version, a port, and the CAS and LDAP server names and ports. The constructor
 * gives every property a default. Deserialize overwrites the properties from child elements of a
 * BIS element, and Serialize writes the same six element names back inside a BIS element, so both
 * methods must keep using matching names.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Security;

	/// <summary>
	/// BIS data source driver specific properties.
	/// </summary>
	public class ProjectDataSourceDriverBISSpecificProperties : ProjectDataSourceDriverSpecificPropertiesBase
	{
		/// <summary>
		/// BIS version.
		/// </summary>
		public enum BISVersion
		{
			Unknown = 0,

			V112 = 1,

			V120 = 2
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public ProjectDataSourceDriverBISSpecificProperties()
		{
			Version = BISVersion.V112;
			Port = 8090;
			CASServerName = "localhost";
			CASServerPort = 8473;
			LDAPServerName = "localhost";
			LDAPServerPort = 389;
		}

		/// <summary>
		/// Connection port.
		/// </summary>
		public int Port { get; set; }

		/// <summary>
		/// CAS server name.
		/// </summary>
		public string CASServerName { get; set; }

		/// <summary>
		/// CAS server port.
		/// </summary>
		public int CASServerPort { get; set; }

		/// <summary>
		/// LDAP server name.
		/// </summary>
		public string LDAPServerName { get; set; }

		/// <summary>
		/// LDAP server port.
		/// </summary>
		public int LDAPServerPort { get; set; }

		/// <summary>
		/// Version.
		/// </summary>
		public BISVersion Version { get; set; }

		protected override bool Deserialize(Torvodex.Common.Tools.Xml.XmlLoader loader)
		{
			loader.SelectElement("BIS");
			// Version is the only read whose result is checked: when ReadElement reports false,
			// Version is set back to V112, so input without that element loads as V112 whatever
			// the object held before.
			if (!loader.ReadElement("Version",
				new Torvodex.Common.Tools.Xml.SetValue<BISVersion>(
				delegate(BISVersion value)
				{
					Version = value;
				})))
				Version = BISVersion.V112;
			// The remaining reads ignore the returned flag; a property changes only if its
			// callback runs, otherwise it keeps its earlier value, such as 8090 for Port from the
			// constructor.
			loader.ReadElement("Port",
				new Torvodex.Common.Tools.Xml.SetValue<int>(
				delegate(int value)
				{
					Port = value;
				}));
			loader.ReadElement("CASServer",
				new Torvodex.Common.Tools.Xml.SetValue<string>(
				delegate(string value)
				{
					CASServerName = value;
				}));
			loader.ReadElement("CASPort",
				new Torvodex.Common.Tools.Xml.SetValue<int>(
				delegate(int value)
				{
					CASServerPort = value;
				}));
			loader.ReadElement("LDAPServer",
				new Torvodex.Common.Tools.Xml.SetValue<string>(
				delegate(string value)
				{
					LDAPServerName = value;
				}));
			loader.ReadElement("LDAPPort",
				new Torvodex.Common.Tools.Xml.SetValue<int>(
				delegate(int value)
				{
					LDAPServerPort = value;
				}));

			// Releases the BIS element chosen by SelectElement above, so the loader is back at the
			// level the caller gave it; the method then reports success in every case.
			loader.UnselectElement();
			return true;
		}

		protected override void Serialize(Torvodex.Common.Tools.Xml.XmlBuilder builder)
		{
			builder.BeginElement("BIS");
			builder.AddElement("Version", Version);
			builder.AddElement("Port", Port);
			builder.AddElement("CASServer", CASServerName);
			builder.AddElement("CASPort", CASServerPort);
			builder.AddElement("LDAPServer", LDAPServerName);
			builder.AddElement("LDAPPort", LDAPServerPort);
			builder.EndElement();
		}
	}
}
