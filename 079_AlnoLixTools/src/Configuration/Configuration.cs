/*
 * Abstract base for a scoped configuration that holds repository registrations, log settings, a
 * log service and links to other configurations. Subclasses supply CreateInstance, LoadInternal
 * and SaveInternal. Load runs LoadInternal and then removes the registrations the current
 * application should not see. Refresh discards every section before reloading, and Save refuses to
 * run on a read-only instance. Merge builds a deep copy, folds in the registrations reachable
 * through links and marks the result read-only, so a merged view cannot be saved.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;

using Torvodex.Common.Tools;
using Torvodex.Common.Tools.Extenders;

namespace AlnoLix.Tools.Configuration
{
	internal abstract class Configuration : IRepositoryConfiguration
	{
		/// <summary>
		/// Null until LoadInternal or CreateDefaultConfiguration assigns it, and Load enumerates
		/// it, so LoadInternal must set it.
		/// </summary>
		protected RepositoryRegistrations _registrations = null;

		protected Configuration(DWCoreConfiguration parent, ConfigurationScope type, string name, string source)
		{
			Parent = parent;

			Type = type;
			Name = name;
			Source = source;
		}

		public ConfigurationScope Type { get; private set; }

		public virtual string Name { get; set; }
		public string Description { get; set; }

		public string Source { get; set; }
		public virtual string FullSourcePath { get { return Source; } }

		public IRepositoryRegistrations Registrations { get { return _registrations; } }

		public Log Log { get; protected set; }
		public LogService LogService { get; protected set; }

		public Links Links { get; protected set; }

		public virtual bool HasAdministrationAccess { get { return false; } }

		public string AdminUserName
		{
			get;
			internal set;
		}

		public virtual void SetAdministrationAccess(string user, string password)
		{
		}

		public virtual void ChangeAdministrationCredentials(string oldPassword, string newPassword)
		{
		}

		public void Save()
		{
			if (IsReadOnly)
				throw new ReadonlyConfigurationException();

			SaveInternal();
		}

		public void Refresh()
		{
			_registrations = null;
			this.Log = null;
			this.LogService = null;
			this.Links = null;

			RefreshInternal();
			Load();
		}

		/// <summary>
		/// Registrations already in the copy are never replaced, so this configuration's own
		/// entries win over linked ones, and among linked ones the first visited wins. Example:
		/// this holds A and a link holds A and B, so the result holds this A plus a copy of B.
		/// </summary>
		public IRepositoryConfiguration Merge()
		{
			Configuration configMerged = this.DeepCopy();

			if (Links.Count > 0)
			{
				configMerged = Merge(this, configMerged, new List<string>());
			}

			configMerged.IsReadOnly = true;

			return configMerged;
		}

		public override int GetHashCode()
		{
			return this.ToString().GetHashCode();
		}

		public override string ToString()
		{
			return String.Format("{0} ({1}) from '{2}'", Name, Type.Caption(), Source);
		}

		/// <summary>
		/// Two configurations are equal when the scope matches exactly and Name and Source match
		/// ignoring case, so "Main" from "C:\Cfg" equals "MAIN" from "c:\cfg".
		/// </summary>
		public override bool Equals(object obj)
		{
			Configuration config = obj as Configuration;

			if (config == null) return false;
			if (object.ReferenceEquals(this, config)) return true;

			return
				this.Type == config.Type &&
				String.Compare(this.Name, config.Name, true) == 0 &&
				String.Compare(this.Source, config.Source, true) == 0 ;
		}

		/// <summary>
		/// Null checks use ReferenceEquals because == here would call this operator again.
		/// </summary>
		public static bool operator ==(Configuration a, Configuration b)
		{
			if (object.ReferenceEquals(a, null) && object.ReferenceEquals(b, null))
			{
				return true;
			}

			if (object.ReferenceEquals(a, null) || object.ReferenceEquals(b, null))
			{
				return false;
			}

			return a.Equals(b);
		}

		public static bool operator !=(Configuration a, Configuration b)
		{
			return !(a == b);
		}

		internal DWCoreConfiguration Parent { get; private set; }

		internal bool IsReadOnly { get; private set; }

		internal void Load()
		{
			LoadInternal();

			bool isAdmin = DorverenBiApplications.Current.Realm == DorverenBiApplicationRealm.Admin && DorverenBiApplications.Current.Type == DorverenBiApplicationType.DWSecurity;
			// Iterates a snapshot from ToList so that registrations can be removed from the live
			// collection inside the loop.
			foreach (RepositoryRegistration reg in _registrations.ToList())
			{
				if (FilterInternal(reg, isAdmin))
				{
					_registrations.Remove(reg);
				}
			}
		}

		internal virtual void OnAddRegistration(RepositoryRegistration cos)
		{ }

		internal virtual void OnRemoveRegistration(RepositoryRegistration cos)
		{ }

		protected virtual void RefreshInternal()
		{}

		/// <summary>
		/// Returns true for a registration that Load should remove. Admin-realm security
		/// applications keep everything. In the service realm a registration is dropped unless its
		/// application list is as long as the full set of known applications. In any other realm it
		/// is dropped unless it lists the current application.
		/// </summary>
		protected virtual bool FilterInternal(RepositoryRegistration registration, bool isAdmin)
		{
			return !isAdmin && (((DorverenBiApplications.Current.Realm == DorverenBiApplicationRealm.DwService) && (registration.Applications.Count < DorverenBiApplications.Applications.Count())) ||
								((DorverenBiApplications.Current.Realm != DorverenBiApplicationRealm.DwService) && (!registration.Applications.Contains(DorverenBiApplications.Current))));
		}

		/// <summary>
		/// Builds in-memory defaults: empty registrations, a file sink and a system log sink plus
		/// two filters for both Log and LogService, and the link list. Machine-scope configurations
		/// also get a link to the machine data path.
		/// </summary>
		protected void CreateDefaultConfiguration()
		{
			_registrations = new RepositoryRegistrations(this);

			Log = new Log();
			Log.Sinks.TextFileSink = new TextFileSink("Log");
			Log.Sinks.SystemLogSink = new SystemLogSink("COS");

			CreateDefaultLogFilters(Log.Filters);

			LogService = new LogService();
			LogService.ListeningPort = 12345;
			LogService.LogServiceSinks.TextFileSink = new TextFileSink("ServiceLog");
			LogService.LogServiceSinks.SystemLogSink = new SystemLogSink("COSService");

			CreateDefaultLogFilters(LogService.Filters);

			Links = new Links(this);

			if (this.Type == ConfigurationScope.Machine)
			{
				/* create the default machine level link */
				this.Links.Add(new Link(this.Links, "Machine", null, ConfigurationScope.Machine, ConfigFileManager.MachineDataPath));
			}
		}

		private void CreateDefaultLogFilters(Filters filters)
		{
			Filter filter = new Filter("Errors", "Logs all errors to System Event log", LogAPI.LogLevelType.Error, LogAPI.LogType.System);
			filters.Add(filter);

			filter = new Filter("User logon", "Logs all user logon attemps", LogAPI.LogLevelType.Info, LogAPI.LogType.System);
			filter.IDs.Add(new ID(202, 204));

			filters.Add(filter);
		}

		/// <summary>
		/// Walks the links depth first. The sources list records each visited configuration's
		/// source, compared ignoring case, so a configuration reached twice or through a cycle is
		/// processed once.
		/// </summary>
		private Configuration Merge(Configuration currentConfig, Configuration configFinal, List<string> sources)
		{
			foreach (Link link in currentConfig.Links)
			{
				Configuration config = link.Configuration as Configuration;
				if (config != null)
				{
					if (sources.All(source => String.Compare(source, config.Source, true) != 0))
					{
						sources.Add(config.Source);

						foreach (RepositoryRegistration reg in config._registrations)
						{
							if (configFinal._registrations[reg.Name] == null)
							{
								configFinal._registrations.Add(reg.DeepCopy());
							}
						}

						Merge(config, configFinal, sources);
					}
				}
			}

			return configFinal;
		}

		/// <summary>
		/// Goes through CreateInstance so the copy keeps the derived type and scope. Each section
		/// is copied only when present, and the copy starts writable.
		/// </summary>
		private Configuration DeepCopy()
		{
			Configuration config = CreateInstance(this.Name, this.Source);

			config.Description = this.Description;
			config._registrations = _registrations != null ? _registrations.DeepCopy(config) : null;
			config.Links = this.Links != null ? this.Links.DeepCopy() : null;
			config.Log = this.Log != null ? this.Log.DeepCopy() : null;
			config.LogService = this.LogService != null ? this.LogService.DeepCopy() : null;

			return config;
		}

		protected abstract Configuration CreateInstance(string name, string source);
		protected abstract void LoadInternal();
		protected abstract void SaveInternal();
	}
}
