using System;
using System.IO;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Various supported Provider versions
	//
	public enum ProviderVersion
	{
		Unknown,
		V112,
		V120
	};

	//
	// Services factory parameters
	//
	// This structure is used to initialize the services factory
	public sealed class FactoryParameters
	{
		// data members
		private ProviderVersion version; // version used to create service
		/// <summary>
		/// Stored without any trailing slash or backslash, because every path is built by appending
		/// constants that begin with a backslash.
		/// </summary>
		private string jreHome; // JRE path
		/// <summary>
		/// Set only by CheckJRE, so GetJrePath picks the matching JVM only after CheckJRE has run.
		/// </summary>
		private bool clientJvm = false; // client JVM to load
		private string providerRoot; // Provider path
		private int heapMin; // Java VM minimum heap size
		private int heapMax; // Java VM maximum heap size
		private int permGen; // permanent generation size

		//
		// Construct all parameters
		public FactoryParameters(ProviderVersion _version, string _jreHome, string _providerRoot)
		{
			// set version
			version = _version;
			// set paths
			JREHome = _jreHome;
			// Both setters throw ArgumentException on null or empty paths, so construction fails
			// before any field is left half set.
			ProviderRoot = _providerRoot;
		}

		// retrieves or sets the version to create
		public ProviderVersion Version
		{
			get { return version; }
			set { version = value; }
		}
		// retrieves or sets the JRE path
		public string JREHome
		{
			get { return jreHome; }
			set
			{
				// validate path
				if (string.IsNullOrEmpty(value)) {
					throw new ArgumentException("JRE path cannot be empty.");
				}
				// set path
				jreHome = value.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
			}
		}
		// retrieves or sets the Provider path
		public string ProviderRoot
		{
			get { return providerRoot; }
			set
			{
				// validate path
				if (string.IsNullOrEmpty(value)) {
					throw new ArgumentException("Provider path cannot be empty.");
				}
				// set path
				providerRoot = value.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
			}
		}

		// retrieves or sets the Java Virtual Machine minimum heap size
		public int JavaHeapMinimumSize
		{
			get { return heapMin; }
			set { heapMin = value; }
		}
		// retrieves or sets the Java Virtual Machine maximum heap size
		public int JavaHeapMaximumSize
		{
			get { return heapMax; }
			set { heapMax = value; }
		}
		// retrieves or sets the Java Virtual Machine permanent generation size
		public int JavaPermanentGenerationSize
		{
			get { return permGen; }
			set { permGen = value; }
		}

		// check JRE home
		internal bool CheckJRE(MessageConsumer messages)
		{
			// validate path
			if (string.IsNullOrEmpty(jreHome) == false && Directory.Exists(jreHome)) {
				// The client JVM wins when both client and server are installed.
				if (File.Exists(jreHome + Constants.ClientJVM)) {
					// client machine
					clientJvm = true;
					return true;
				}
				if (File.Exists(jreHome + Constants.ServerJVM)) {
					// server machine
					clientJvm = false;
					return true;
				}
			}
			// error
			messages.Error("'{0}' is not valid JRE home directory.", jreHome);
			return false;
		}
		// check Provider paths
		internal bool CheckProvider(MessageConsumer messages)
		{
			// validate path
			if (string.IsNullOrEmpty(providerRoot) == false && Directory.Exists(providerRoot + Constants.Provider112Folder) && Directory.Exists(providerRoot + Constants.Provider120Folder)) {
				// path is good
				return true;
			}
			// error
			messages.Error("'{0}' is not valid provider path.", providerRoot);
			return false;
		}
		// validate JVM memory sizes
		internal bool CheckMemorySettings(MessageConsumer messages)
		{
			// check values
			if (heapMin < 0 || heapMax < 0 || heapMin > heapMax) {
				messages.Error("JVM memory settings are not valid.");
				return false;
			}
			return true;
		}

		// retrieve JRE location
		internal string GetJrePath()
		{
			return string.Format("{0}{1}", jreHome, clientJvm ? Constants.ClientJVM : Constants.ServerJVM);
		}
		// retrieve provider location
		internal string GetProviderPath()
		{
			switch (version)
			{
			case ProviderVersion.V112:
				return string.Format("{0}{1}", providerRoot, Constants.Provider112Folder);
			case ProviderVersion.V120:
				return string.Format("{0}{1}", providerRoot, Constants.Provider120Folder);
			}
			// An Unknown version gives an empty path, so the bridge receives no provider folder.
			return "";
		}

		// retrieve native bridge parameters
		internal BridgeParameters GetBridgeParameters()
		{
			BridgeParameters bp = new BridgeParameters();
			// set values
			bp.Version = Bridge.ProviderVersion.Unknown;
			switch (version)
			{
			case ProviderVersion.V112:
				bp.Version = Bridge.ProviderVersion.V112;
				break;
			case ProviderVersion.V120:
				bp.Version = Bridge.ProviderVersion.V120;
				break;
			}
			bp.JreHome = GetJrePath();
			bp.ProviderPath = GetProviderPath();
			bp.HeapMinimum = heapMin;
			bp.HeapMaximum = heapMax;
			bp.PermanentGenerationSize = permGen;
			// return result
			return bp;
		}
	}
}
