/*
 * Collects every repository-registration configuration the process uses in one lazily created
 * singleton guarded by a lock. Refresh, which the constructor runs, reads the user and machine
 * configuration files. It also builds two managers, one for enterprise configurations listed as
 * registry values under the current user and one for registration services. Configurations joins
 * all of these with the ones loaded on demand through LoadConfiguration and leaves out nulls. A
 * file that fails to load is logged, not thrown, so the caller still gets a configuration object.
 * Adds, removes and renames of enterprise configurations are written back to the registry.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Win32;
using Torvodex.Common.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// All configurations of repository registrations this process knows: the user's, the
	/// machine's, the enterprise configurations and the registration services listed in the
	/// registry, and any linked or loaded on demand.
	/// </summary>
	public class DWCoreConfiguration
	{
		public const string ConfigurationFileName = "DWCoreConfiguration.xml";
		private const string ProductFolder = "TORVODEX AG";

		/// <summary>
		/// Created on the first access to Singleton. The lock makes concurrent first calls share
		/// one instance.
		/// </summary>
		private static DWCoreConfiguration _singleton;
		private static readonly object _lock = new object();

		private Configuration _userConfiguration;
		private Configuration _machineConfiguration;
		private EnterpriseRegistryManager _enterpriseManager;
		private RegistrationServiceManager _serviceManager;
		/// <summary>
		/// Holds the configurations added through LoadConfiguration; Refresh clears them.
		/// </summary>
		private readonly List<Configuration> _loaded = new List<Configuration>();

		private DWCoreConfiguration()
		{
			// Everything is read in the constructor, so the first access to Singleton already does
			// file and registry I/O.
			Refresh();
		}

		public static DWCoreConfiguration Singleton
		{
			get
			{
				lock (_lock)
				{
					return _singleton ?? (_singleton = new DWCoreConfiguration());
				}
			}
		}

		public IRepositoryConfiguration UserConfiguration
		{
			get { return _userConfiguration; }
		}

		public IRepositoryConfiguration MachineConfiguration
		{
			get { return _machineConfiguration; }
		}

		public IEnumerable<IRepositoryConfiguration> Configurations
		{
			get
			{
				// The order is user, machine, enterprise, services, then loaded configurations. A
				// new list is returned on every call, so callers can't change the internal lists
				// through it.
				var all = new List<Configuration> { _userConfiguration, _machineConfiguration };
				all.AddRange(_enterpriseManager.Configurations);
				all.AddRange(_serviceManager.Configurations);
				all.AddRange(_loaded);
				return all.Where(c => c != null).Cast<IRepositoryConfiguration>().ToList();
			}
		}

		/// <summary>
		/// Reads every configuration again.
		/// </summary>
		public void Refresh()
		{
			// The managers are replaced by new instances as well, so Configuration objects held
			// from before a Refresh are no longer listed.
			_loaded.Clear();
			_userConfiguration = LoadFile(ConfigurationScope.User, "User",
				Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ProductFolder));
			_machineConfiguration = LoadFile(ConfigurationScope.Machine, "Machine", ConfigFileManager.MachineDataPath);
			_enterpriseManager = new EnterpriseRegistryManager(this);
			_enterpriseManager.Load();
			_serviceManager = new RegistrationServiceManager(this);
			_serviceManager.Load();
		}

		public IRepositoryConfiguration GetMachineConfiguration()
		{
			return _machineConfiguration;
		}

		/// <summary>
		/// The machine configuration merged with the configurations it links to (read-only).
		/// </summary>
		public IRepositoryConfiguration GetCurrentConfiguration()
		{
			// Merge is called on every call and nothing is cached here.
			return _machineConfiguration.Merge();
		}

		public IRepositoryRegistration GetRepositoryRegistration(string name)
		{
			return GetCurrentConfiguration().Registrations[name];
		}

		/// <summary>
		/// Reads the configuration file in the folder source, creating a default one where none
		/// exists.
		/// </summary>
		public IRepositoryConfiguration LoadConfiguration(ConfigurationScope scope, string source)
		{
			// The name is the last folder in source. A trailing separator is trimmed first, so
			// /data/cfg/ gives cfg and not an empty name.
			Configuration configuration = LoadFile(scope, Path.GetFileName(source.TrimEnd(Path.DirectorySeparatorChar)), source);
			// Each call appends, even for the same folder, so loading a folder twice lists it
			// twice in Configurations.
			_loaded.Add(configuration);
			return configuration;
		}

		private Configuration LoadFile(ConfigurationScope scope, string name, string source)
		{
			var configuration = new LocalFileConfiguration(this, scope, name, source);
			try
			{
				configuration.Load();
			}
			catch (Exception exc)
			{
				// The error is logged and not rethrown. The caller still gets the object, in
				// whatever state Load left it.
				LOG.WriteError(exc, "Error loading configuration " + source);
			}
			return configuration;
		}
	}

	/// <summary>
	/// A configuration file in a folder (user, machine, global and linked configurations).
	/// </summary>
	internal class LocalFileConfiguration : FileConfiguration
	{
		public LocalFileConfiguration(DWCoreConfiguration parent, ConfigurationScope type, string name, string path)
			: base(parent, type, name, path)
		{
		}

		/// <summary>
		/// Copies are created with the same parent and scope, so a configuration derived from a
		/// local file is again a local file.
		/// </summary>
		protected override Configuration CreateInstance(string name, string source)
		{
			return new LocalFileConfiguration(Parent, Type, name, source);
		}
	}

	/// <summary>
	/// Base of the managers that keep a list of configurations of one scope in the registry.
	/// </summary>
	internal abstract class ConfigurationManager
	{
		private readonly List<Configuration> _configurations = new List<Configuration>();

		protected ConfigurationManager(DWCoreConfiguration parent)
		{
			Parent = parent;
		}

		public DWCoreConfiguration Parent { get; private set; }

		public abstract ConfigurationScope Scope { get; }

		public IEnumerable<Configuration> Configurations
		{
			get { return _configurations; }
		}

		public abstract void Load();

		public Configuration Add(string name, string path)
		{
			// Names are compared without regard to case, so adding Sales when SALES exists throws
			// before anything is created or loaded.
			if (_configurations.Any(c => string.Compare(c.Name, name, true) == 0))
				throw new CommonObjectStoreConfigurationException(name);
			Configuration configuration = CreateConfiguration(name, path);
			// Load runs before the configuration is listed, so a failing Load leaves both the list
			// and the registry unchanged.
			configuration.Load();
			AddConfiguration(configuration);
			// This hook runs once the list holds the configuration; the enterprise manager uses it
			// to write the registry value.
			OnAddConfiguration(configuration);
			return configuration;
		}

		public void Remove(Configuration configuration)
		{
			// The hook runs only when the configuration was in the list, so removing one that
			// isn't listed touches no registry value.
			if (_configurations.Remove(configuration))
				OnRemoveConfiguration(configuration);
		}

		protected void AddConfiguration(Configuration configuration)
		{
			_configurations.Add(configuration);
		}

		protected abstract Configuration CreateConfiguration(string name, string path);

		protected virtual void OnAddConfiguration(Configuration configuration)
		{
		}

		protected virtual void OnRemoveConfiguration(Configuration configuration)
		{
		}
	}

	/// <summary>
	/// Enterprise configurations: files on shared folders, listed by name and folder in the
	/// registry.
	/// </summary>
	internal class EnterpriseRegistryManager : ConfigurationManager
	{
		const string EnterpriseRegistryKey = @"Software\TORVODEX AG\DecisionWare Common Object Store Administration\Enterprise Configurations";

		public EnterpriseRegistryManager(DWCoreConfiguration parent)
			: base(parent)
		{
			// Creates the key when it is missing, so later opens of the key for writing find it.
			RegistryHelper.AssureKey(Registry.CurrentUser, EnterpriseRegistryKey);
		}

		public override ConfigurationScope Scope
		{
			get { return ConfigurationScope.Enterprise; }
		}

		public override void Load()
		{
			// Without permission to read the key, the SecurityException is swallowed and the list
			// keeps whatever was already added.
			try
			{
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(EnterpriseRegistryKey))
				{
					if (key == null)
						return;
					foreach (string name in key.GetValueNames())
					{
						// Each value name is a configuration name, and its string data is the
						// folder; data that is not a string gives a null source.
						var configuration = new EnterpriseConfiguration(Parent, this, name, key.GetValue(name) as string);
						// A configuration that fails to load is logged and still added, so it
						// stays listed and can be removed.
						try
						{
							configuration.Load();
						}
						catch (Exception exc)
						{
							LOG.WriteError(exc);
							LOG.WriteError("Error loading enterprise configuration source {0}", name);
						}
						AddConfiguration(configuration);
					}
				}
			}
			catch (System.Security.SecurityException)
			{
			}
		}

		/// <summary>
		/// A renamed configuration may not take the name of another one.
		/// </summary>
		internal void OnConfigurationNameChange(string prevName, EnterpriseConfiguration configuration)
		{
			// The configuration itself is skipped by reference, so changing only the letter case
			// of its own name does not throw.
			if (Configurations.Any(c => !ReferenceEquals(c, configuration) && string.Compare(c.Name, configuration.Name, true) == 0))
				throw new CommonObjectStoreConfigurationException(configuration.Name);
		}

		internal void UpdateConfiguration(EnterpriseConfiguration configuration, string oldName = null)
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(EnterpriseRegistryKey, true))
			{
				// The new name is written first. Deleting the old value with false does not throw
				// when that value is already gone.
				key.SetValue(configuration.Name, configuration.Source);
				if (!string.IsNullOrEmpty(oldName))
					key.DeleteValue(oldName, false);
			}
		}

		protected override Configuration CreateConfiguration(string name, string path)
		{
			return new EnterpriseConfiguration(Parent, this, name, path);
		}

		protected override void OnAddConfiguration(Configuration configuration)
		{
			// Adding an enterprise configuration stores its name with its source folder as a
			// registry value.
			UpdateConfiguration((EnterpriseConfiguration)configuration);
		}

		protected override void OnRemoveConfiguration(Configuration configuration)
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(EnterpriseRegistryKey, true))
			{
				key.DeleteValue(configuration.Name, false);
			}
		}
	}

	/// <summary>
	/// A registration service reached at the URL in Source, with the administrator's credentials
	/// and the certificate fingerprint kept in the registry. The service itself is not part of this
	/// program: its registrations are not read here, so the configuration holds the defaults.
	/// </summary>
	internal class RegistrationServiceConfiguration : Configuration
	{
		/// <summary>
		/// May be null; Name and SaveInternal then skip their registry updates.
		/// </summary>
		private readonly RegistrationServiceManager _manager;

		public RegistrationServiceConfiguration(DWCoreConfiguration parent, RegistrationServiceManager manager, string name, string source)
			: base(parent, ConfigurationScope.Service, name, source)
		{
			_manager = manager;
		}

		/// <summary>
		/// Kept only in memory here. SetAdministrationAccess sets it together with the user name.
		/// </summary>
		public string AdminUserPassword { get; set; }

		public string CertificateFingerprint { get; set; }

		public override string Name
		{
			get { return base.Name; }
			set
			{
				string prevName = base.Name;
				base.Name = value;
				// A rename is passed on only when there was a previous name and the new one
				// differs from it by more than letter case.
				if (_manager != null && prevName != null && String.Compare(prevName, value, true) != 0)
					_manager.UpdateConfiguration(this, prevName);
			}
		}

		public override void SetAdministrationAccess(string user, string password)
		{
			AdminUserName = user;
			AdminUserPassword = password;
		}

		protected override Configuration CreateInstance(string name, string source)
		{
			return new RegistrationServiceConfiguration(Parent, _manager, name, source);
		}

		protected override void LoadInternal()
		{
			// Loading only sets the defaults; nothing is read from Source.
			CreateDefaultConfiguration();
		}

		protected override void SaveInternal()
		{
			// Saving writes only this configuration's registry entry, through the manager.
			if (_manager != null)
				_manager.UpdateConfiguration(this);
		}
	}
}
