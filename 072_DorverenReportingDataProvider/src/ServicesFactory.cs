/*
 * Holds process-wide static state that loads the native provider bridge once and then hands out
 * metadata services over it. Initialize must succeed before GetMetadataService, which otherwise
 * throws. Initialize validates the JRE, the provider folders and the heap sizes, reads heap values
 * from provider.properties when none are given, and then keeps the loaded BridgeLoader.
 * GetMetadataService connects a new bridge and builds the implementing MetadataService by
 * reflection, caching its constructor. Dispose unloads the bridge so that Initialize can run
 * again.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Services factory
	//
	// This factory is used to create services working the same with any provider version supported.
	public static class ServicesFactory
	{
		// data members
		private static List<ProviderVersion> versions = null;
		private static ProviderVersion version = ProviderVersion.Unknown;
		/// <summary>
		/// Shared by Initialize and every bridge made in GetMetadataService; with no reporter it
		/// throws DataProviderException on errors.
		/// </summary>
		private static MessageConsumer messages;
		/// <summary>
		/// Non-null only after a successful load; acts as the initialized flag for Initialize and
		/// GetMetadataService.
		/// </summary>
		private static BridgeLoader loader;
		/// <summary>
		/// Cached on first use so the reflection lookup runs once per process.
		/// </summary>
		private static ConstructorInfo serviceConstructor;

		// retrieves all supported versions
		public static List<ProviderVersion> SupportedVersions
		{
			get
			{
				// Built lazily; the same mutable list instance is returned on every access.
				if (versions == null) {
					// create list of supported versions
					versions = new List<ProviderVersion>();
					versions.Add(ProviderVersion.V112);
					versions.Add(ProviderVersion.V120);
				}
				return versions;
			}
		}

		//
		// Initialize factory for specific version
		public static bool Initialize(FactoryParameters parameters, IErrorReporter reporter)
		{
			// check if factory already initialized
			if (loader != null) return true;
			// validate parameters
			if (parameters == null) {
				throw new ArgumentNullException("parameters");
			}
			// create message consumer
			messages = new MessageConsumer(reporter, reporter == null);
			// validate configuration
			if (parameters.CheckJRE(messages) == false) {
				// On success CheckJRE has also chosen the client or server jvm.dll used later by
				// GetBridgeParameters.
				return false;
			}
			// Requires both the V1.1.2 and V1.2.0 folders under the root, whichever version is
			// requested.
			if (parameters.CheckProvider(messages) == false) {
				return false;
			}
			// check if heap settings specified
			if (parameters.JavaHeapMinimumSize <= 0 && parameters.JavaHeapMaximumSize <= 0)
			{
				// use values found in provider settings file
				Dictionary<string, string> props = ReadProperties(parameters.GetProviderPath() + @"\provider.properties");
				// The file must hold exactly two entries; e.g. java.heap.minimum=256 and
				// java.heap.maximum=1024 set both sizes, while a third entry makes the file
				// ignored.
				if (props != null && props.Count == 2)
				{
					int value;
					// A missing or non-numeric entry leaves that size unchanged for
					// CheckMemorySettings to judge.
					if (props.ContainsKey("java.heap.minimum") && int.TryParse(props["java.heap.minimum"], out value))
					{
						parameters.JavaHeapMinimumSize = value;
					}
					if (props.ContainsKey("java.heap.maximum") && int.TryParse(props["java.heap.maximum"], out value))
					{
						parameters.JavaHeapMaximumSize = value;
					}
				}
			}
			// Runs after the file fallback, so file values are checked too: a negative size or a
			// minimum above the maximum fails.
			if (parameters.CheckMemorySettings(messages) == false) {
				return false;
			}
			// load provider
			BridgeLoader l = new BridgeLoader();
			// A false Load and a loader not reporting Loaded both count as failure; with no
			// reporter, the consumer throws the loader's errors as chained exceptions.
			if (l.Load(parameters.GetBridgeParameters()) == false || l.Loaded == false) {
				messages.Error(l.Errors);
				// error - stop everything
				return false;
			}
			// everything is okay - save
			loader = l;
			// State is saved only after full success, so a failed call leaves the factory
			// uninitialized and open to retry.
			version = parameters.Version;
			return true;
		}
		//
		// Finalize factory
		public static void Dispose()
		{
			// unload native bridge
			if (loader != null)
			{
				loader.Unload();
			}
			// Cleared even when nothing was loaded; GetMetadataService throws until Initialize
			// succeeds again.
			loader = null;
		}

		//
		// Create connection service
		public static IMetadataService GetMetadataService(ConnectionParameters parameters)
		{
			// check if factory initialized
			if (loader == null || loader.Loaded == false)
			{
				throw new InvalidOperationException("Services factory is not initialized.");
			}
			// validate parameters
			if (parameters == null) {
				throw new ArgumentNullException("parameters");
			}
			// create native service
			try
			{
				// Each call creates its own bridge that shares the factory's message consumer.
				IDataServiceBridge nativeService = loader.CreateServiceBridge(messages);
				if (nativeService.Connect(parameters.GetBridgeParameters()) == false) {
					// A failed connect yields null instead of an exception.
					return null;
				}
				return CreateMetadataService(nativeService);
			}
			catch (DataProviderException e)
			{
				// DataProviderException passes through unchanged; any other exception is wrapped
				// in InvalidOperationException.
				throw e;
			}
			catch (Exception e)
			{
				throw new InvalidOperationException("Services factory cannot create connection to data provider.", e);
			}
		}

		// backward compatibility hack
		private static IMetadataService CreateMetadataService(IDataServiceBridge bridge)
		{
			// retrieve constructor
			if (serviceConstructor == null)
			{
				// try to load assebly
				Assembly asm = null;
				string name = "Dorveren.Reporting.DataProvider";
				// First tries this name with the rest of this assembly's identity, then the DLL
				// file by relative path from the current directory.
				System.Reflection.AssemblyName asmName = new System.Reflection.AssemblyName(typeof(ServicesFactory).Assembly.FullName);
				try {
					asmName.Name = name;
					asm = Assembly.Load(asmName);
				} catch (Exception) {
					// loading failed - 
					asm = null;
				}
				try {	
					if (asm == null) {
						asmName = System.Reflection.AssemblyName.GetAssemblyName(name + ".dll");
						asm = Assembly.Load(asmName);
					}
				} catch (Exception) {
					// loading failed - 
					asm = null;
				}
				// check if loaded
				if (asm == null) {
					throw new InvalidOperationException("Unable to load required version of assembly Dorveren.Reporting.DataProvider.");
				}
				// instantiate service
				Type ft = asm.GetType("Dorveren.Reporting.DataProvider.Implementation.MetadataService");
				if (ft == null) {
					throw new InvalidOperationException("Unable to load required type from implementation assembly.");
				}
				// interface constructor
				serviceConstructor = ft.GetConstructor(new Type[] { typeof(IDataServiceBridge) });
				// The implementation type must expose a public constructor taking a single
				// IDataServiceBridge.
				if (serviceConstructor == null) {
					throw new InvalidOperationException("Unable to construct required type from implementation assembly.");
				}
			}
			// construct object
			object instance = serviceConstructor.Invoke(new object[] { bridge });
			if (instance == null) {
				throw new InvalidOperationException("Unable to construct required type from implementation assembly.");
			}
			// as yields null when the object does not implement IMetadataService.
			return instance as IMetadataService;
		}

		// read provider settings file
		private static Dictionary<string, string> ReadProperties(string fileName)
		{
			// Returns null for a missing file, a malformed line or any exception while reading.
			if (File.Exists(fileName) == true)
			{
				try
				{
					StreamReader reader = File.OpenText(fileName);
					Dictionary<string, string> props = new Dictionary<string, string>();
					string s;
					while ((s = reader.ReadLine()) != null)
					{
						s = s.Trim();
						// Blank lines and lines starting with # are skipped.
						if (s.Length != 0 && s.StartsWith("#") == false)
						{
							int index = s.IndexOf("=");
							// A line with no = or starting with = rejects the whole file; e.g.
							// "java.heap.minimum = 256" gives name java.heap.minimum and value 256
							// after trimming.
							if (index < 1) return null;
							string name = s.Substring(0, index).Trim();
							string value = s.Substring(index + 1).Trim();
							if (string.IsNullOrEmpty(name)) return null;
							// A repeated name makes Add throw, which the catch turns into a null
							// result.
							props.Add(name, value);
						}
					}
					reader.Close();
					return props;
				}
				catch (Exception)
				{
				}
			}
			return null;
		}
	}
}
