using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using AlnoLix.Global;
using AlnoLix.ServerAPI.Database;

namespace Dorveren.BI.Repository.Sso
{
	/// <summary>
	/// Global class for managing the provider versions.
	/// </summary>
	public class ProviderVersions : IEnumerable<ProviderVersion>
	{
		public const string ProviderFolder = "Provider";
		private readonly List<ProviderVersion> _versions;
		private string _rootPath;
		
		private static ProviderVersions _instance;

		private ProviderVersions() 
		{
			_versions = new List<ProviderVersion>();
			_versions.Add(new ProviderVersion("Repository 5.0 - 5.1 (CLR 1.1)", "1.0", new DatabaseVersion(1, 0, 0, 0), new DatabaseVersion(1, 3, 0, 0), new Version(1, 1)));
			_versions.Add(new ProviderVersion("Repository 5.2 - Repository 10.1.7 (CLR 2.0)", "1.4", new DatabaseVersion(1, 4, 0, 0), new DatabaseVersion(1, 9, 0, 0), new Version(2, 0)));
			_versions.Add(new ProviderVersion("Repository 10.3 (CLR 4.0)", "1.10", new DatabaseVersion(1, 10, 0, 0), new DatabaseVersion(1, 10, 0, 0), new Version(4, 0)));
            // The last entry has no upper bound (null), and it must stay last because Current
            // returns the final element of the list.
            _versions.Add(new ProviderVersion("Repository 10.3.1 - ... (CLR 4.0)", "1.11", new DatabaseVersion(1, 11, 0, 0), null, new Version(4, 0)));
		}
		
		/// <summary>
		/// Contains the singleton instance of the provider versions.
		/// </summary>
		public static ProviderVersions Singleton
		{
			// Lazy creation is not locked, so two threads reaching this first could each build an
			// instance; the list contents are the same either way.
			get { return _instance ?? (_instance = new ProviderVersions()); }
		}
		
		/// <summary>
		/// Gets or sets the root path of the assemblies.
		/// </summary>
		public string RootPath
		{
			get { return _rootPath; }
			set
			{
				_rootPath = value;
				// Appends a backslash only when neither separator ends the path, so folder names
				// can be concatenated directly; null is kept as null.
				if( _rootPath != null && !_rootPath.EndsWith("\\") && !_rootPath.EndsWith("/") )
					_rootPath += "\\";
			}
		}

		/// <summary>
		/// Gets the current version.
		/// </summary>
		public ISsoProviderVersion Current
		{
			get { return _versions[_versions.Count - 1]; }
		}

		/// <summary>
		/// Parses the path to the provider and obtains the root path from it.
		/// </summary>
		/// <param name="path">Path</param>
		public void SetRootPathFromProvider(string path)
		{
			string providerTag = string.Format("\\{0}\\", ProviderFolder);
			// Only a match after position 0 counts; a path starting with the tag or without it
			// clears RootPath to null. Example: "C:\App\Provider\X\a.dll" gives "C:\App\".
			RootPath = path.IndexOf(providerTag) > 0 ? path.Substring(0, path.IndexOf(providerTag)) : null;
		}

		/// <summary>
		/// Gets the folder of the version for the given database version.
		/// </summary>
		/// <param name="version">Database version.</param>
		/// <param name="providerType">Name of the driver.</param>
		/// <returns>Folder name.</returns>
		public string GetVersionFolder(IDatabaseInterfaceInfo version, string providerType)
		{
			return GetVersionFolder(new DatabaseVersion(version.Version), providerType);
		}
		
		/// <summary>
		/// Gets the folder of the version for the given database version.
		/// </summary>
		/// <param name="version">Database version.</param>
		/// <param name="providerType">Name of the driver.</param>
		/// <returns>Folder name.</returns>
		public string GetVersionFolder(DatabaseVersion version, string providerType)
		{
			// The first range whose BelongsTo accepts the version wins, so the order of the list
			// decides when ranges overlap. Returns null when no range matches.
			ProviderVersion found = _versions.FirstOrDefault(v => v.BelongsTo(version));
			if (found != null)
			{
				// With a null root path the result is relative, e.g. "Provider\<driver
				// folder>\1.11".
				return string.Format("{0}{1}\\{2}\\{3}", _rootPath, ProviderFolder, SsoDefinition.GetProviderFolder(providerType), found.SourceFolder);
			}
			
			return null;
		}

		public IEnumerator<ProviderVersion> GetEnumerator()
		{
			return _versions.GetEnumerator();
		}

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return _versions.GetEnumerator();
		}
		
		/// <summary>
		/// Gets the version assembly for the given database version.
		/// </summary>
		/// <param name="databaseVersion">Database version.</param>
		/// <param name="rootPath">Root path of the provider.</param>
		/// <param name="driver">Driver.</param>
		/// <returns>Assembly path.</returns>
		public string GetVersionAssembly(DatabaseVersion databaseVersion, string rootPath, string driver)
		{
			// This overwrites the shared RootPath of the singleton for every later call, not only
			// this one.
			SetRootPathFromProvider(rootPath);
			return GetVersionAssembly(databaseVersion, driver);
		}
		
		/// <summary>
		/// Gets the version assembly for the given database version.
		/// </summary>
		/// <param name="databaseVersion">Database version.</param>
		/// <param name="driver">Driver.</param>
		/// <returns>Assembly path.</returns>
		public string GetVersionAssembly(DatabaseVersion databaseVersion, string driver)
		{
			string folder = GetVersionFolder(databaseVersion, driver);
			// Directory.Exists returns false for a null folder, so an unmatched version yields
			// null here.
			if (Directory.Exists(folder))
			{
				// Takes whichever DLL the directory listing yields first, so the folder is
				// expected to hold a single assembly.
				string assembly = Directory.GetFiles(folder, "*.dll").FirstOrDefault();
				if (!string.IsNullOrEmpty(assembly))
					return assembly;
			}
			
			return null;
		}
	}
}
