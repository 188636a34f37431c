using System;
using AlnoLix.Global;
using AlnoLix.ServerAPI.Database;

namespace Dorveren.BI.Repository.Sso
{
	/// <summary>
	/// One build of the sign-on providers, kept in the folder SourceFolder and serving the
	/// database versions from From to To (no upper bound when To is null).
	/// </summary>
	public class ProviderVersion : ISsoProviderVersion
	{
		public ProviderVersion(string name, string sourceFolder, DatabaseVersion from, DatabaseVersion to, Version clrVersion)
		{
			Name = name;
			SourceFolder = sourceFolder;
			From = from;
			To = to;
			ClrVersion = clrVersion;
		}

		public string Name { get; private set; }
		public string SourceFolder { get; private set; }
		public DatabaseVersion From { get; private set; }
		public DatabaseVersion To { get; private set; }
		public Version ClrVersion { get; private set; }

		public bool BelongsTo(DatabaseVersion version)
		{
			return From.CompareTo(version) <= 0 && (To == null || To.CompareTo(version) >= 0);
		}

		public override string ToString()
		{
			return Name;
		}
	}
}
