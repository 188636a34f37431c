using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;
using System.Xml.Serialization;
using Dorveren.BI.Repository.SsoApi;
using Torvodex.Common.Tools;
using Torvodex.Common.Tools.Extenders;
using Torvodex.Common.Tools.Xml;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// A repository registration.
	/// </summary>
	internal class RepositoryRegistration : IRepositoryRegistration
	{
		#region Constants

		/// <summary>
		/// Format version written on save. A registration loaded with a lower version counts as an
		/// older file: its authentication systems are filled on first read, and a full save raises
		/// its version once any system exists.
		/// </summary>
		private const int Version = 3;

		#endregion

		#region Fields

		/// <summary>
		/// Version read from the XML. It equals Version for registrations built in code, so only
		/// older loaded files take the upgrade paths.
		/// </summary>
		private int _loadedVersion;
		private String _name;
		private Database _database;
		private List<Guid> _authentications;

		#endregion

		#region Constructors

		/// <summary>
		/// Constructs and initializes a default instance of the 
		/// <see cref="RepositoryRegistration" /> class.
		/// </summary>
		private RepositoryRegistration()
		{
			// Every instance starts at the current version with culture "en", an empty database
			// and empty lists. The public constructors run this first, then set the parent and
			// name.
			_loadedVersion = Version;
			_database = new Database();
			this.Culture = System.Globalization.CultureInfo.GetCultureInfo("en");
			_authentications = new List<Guid>();
			this.Applications = new List<DorverenBiApplication>();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="RepositoryRegistration" /> class 
		/// with the specified parent configuration.
		/// </summary>
		public RepositoryRegistration(Configuration parent)
			: this()
		{
			this.Configuration = parent;
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="RepositoryRegistration" /> class with 
		/// the specified parent configuration and repository name.
		/// </summary>
		/// <param name="parent"> 
		/// The parent configuration. 
		/// </param> 
		/// <param name="name"> 
		/// The repository name. 
		/// </param> 
		public RepositoryRegistration(Configuration parent, String name)
			: this()
		{
			this.Configuration = parent;
			this.Name = name;
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="RepositoryRegistration" />class with
		/// the specified parent configuration and database.
		/// </summary>
		/// <param name="parent"> 
		/// The parent configuration. 
		/// </param> 
		/// <param name="database"> 
		/// The database. 
		/// </param> 
		public RepositoryRegistration(Configuration parent, IRepositoryDatabase database)
			: this()
		{
			this.Configuration = parent;
			_database = database as Database;
		}

		/// <summary>
		/// Constructs and initializes an instance of the
		/// <see cref="RepositoryRegistration" /> class with the specified
		/// parent configuration, repository name and database. 
		/// </summary>
		/// <param name="parent"> 
		/// The parent configuration. 
		/// </param> 
		/// <param name="name"> 
		/// The repository name. 
		/// </param> 
		/// <param name="database"> 
		/// The database. 
		/// </param> 
		public RepositoryRegistration(Configuration parent, String name, IRepositoryDatabase database)
			: this()
		{
			this.Configuration = parent;
			this.Name = name;
			_database = database as Database;
		}

		#endregion

		#region IRepositoryRegistration Members

		/// <summary>
		/// Gets or sets the preference name of the repository to register.
		/// </summary>
		/// <exception cref="DWCoreToolsConfigurationInvalidNameException">
		/// Thrown if the name contains invalid characters or is empty.
		/// </exception>
		public String Name
		{
			get
			{
				return _name;
			}

			set
			{
				// Null, empty and whitespace-only names are rejected, so a name set here is never
				// blank. Load writes the field directly and skips this check.
				if (value.IsNullOrEmptyAfterTrim())
				{
					throw new DWCoreToolsConfigurationInvalidNameException();
				}

				_name = value;
			}
		}

		/// <summary>
		/// Returns the unique name of the repository to register.
		/// </summary>
		public String UniqueName
		{
			get
			{
				// The prefix keeps registrations with the same name apart per scope: the Windows
				// account for user scope, the computer name for machine scope, and a fixed
				// per-scope prefix plus the configuration name for enterprise and service scope.
				// Example: machine "SRV01" and name "Sales" give "SRV01_Sales". With no
				// configuration, or any other scope, the plain name is returned.
				if (this.Configuration != null)
				{
					switch (this.Configuration.Type)
					{
						case ConfigurationScope.User:
							return String.Format("{0}_{1}", WindowsIdentity.GetCurrent().Name, _name);
						case ConfigurationScope.Machine:
							return String.Format("{0}_{1}", Environment.MachineName, _name);
						case ConfigurationScope.Enterprise:
							return String.Format("65899F1DDB804e278BB72DCA4B567F97_{0}_{1}", this.Configuration.Name, _name);
						case ConfigurationScope.Service:
							return String.Format("D08A8E413E99413F953C1D85C575AA6D_{0}_{1}", this.Configuration.Name, _name);
					}
				}

				return _name;
			}
		}

		/// <summary>
		/// Gets or sets the repository description.
		/// </summary>
		public String Description
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the culture of the repository.
		/// </summary>
		public System.Globalization.CultureInfo Culture
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets whether Remoting should be used to connect to the 
		/// database.
		/// </summary>
		public Boolean UseRemoting
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the name of the Kernel server computer.
		/// </summary>
		public String ComputerName
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the port number of the Kernel server computer.
		/// </summary>
		public Int32 PortNumber
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the tenant name. 
		/// </summary>
		public String Tenant
		{
			get;
			set;
		}

		/// <summary>
		/// Gets the list of the authentication systems to which you can connect 
		/// using this repository.
		/// </summary>
		public List<Guid> AuthenticationSystems
		{
			get
			{
				// The SSO enumerator is queried only for an older file whose list is still empty.
				// Results are stored in the list, so later calls skip the query. A failure is
				// swallowed and leaves the list empty, so the next call tries again. The live list
				// is returned, so callers' changes persist.
				if (_loadedVersion < Version && _authentications.Count == 0)
				{
					try
					{
						var enumerator = new SsoEnumerator();
						var providers = enumerator.GetProviders(this);
						if (providers != null)
						{
							_authentications.AddRange(providers);
						}
					}
					catch
					{
					}
				}

				return _authentications;
			}
		}

		/// <summary>
		/// Returns the list of DorverenBiApplication objects that represent the DW 
		/// Applications associated with the repository registration.
		/// </summary>
		public List<DorverenBiApplication> Applications
		{
			get;
			private set;
		}

		/// <summary>
		/// Gets or sets whether the repository is a default repository.
		/// </summary>
		public Boolean IsDefault
		{
			get;
			set;
		}

		/// <summary>
		/// Gets GUID of the default project.
		/// </summary>
		public Guid DefaultProject
		{
			get;
			set;
		}

		/// <summary>
		/// Gets name of the default project.
		/// </summary>
		public String DefaultProjectName
		{
			get;
			set;
		}

		/// <summary>
		/// Gets GUID of the default report catalog.
		/// </summary>
		public Guid DefaultReportCatalog
		{
			get;
			set;
		}

		/// <summary>
		/// Gets name of the default report catalog.
		/// </summary>
		public String DefaultReportCatalogName
		{
			get;
			set;
		}

		/// <summary>
		/// Returns the database connection information for the repository to 
		/// register.
		/// </summary>
		public IRepositoryDatabase Database
		{
			get
			{
				return _database;
			}
		}

		/// <summary>
		/// Returns the parent configuration.
		/// </summary>
		public IRepositoryConfiguration Parent
		{
			get
			{
				return this.Configuration;
			}
		}

		/// <summary>
		/// Exports the repository registration to a string.
		/// </summary>
		/// <returns> 
		/// A string containing the exported deployment details.
		/// </returns> 
		public String Export()
		{
			return this.ExportInternal(true);
		}

		#endregion

		#region Public overrides

		/// <summary>
		/// Gets the hash code of the object.
		/// </summary>
		public override int GetHashCode()
		{
			// Uses only the name, the same field Equals compares, so equal registrations hash
			// alike.
			return this.Name.GetHashCode();
		}

		/// <summary>
		/// Returns the name of the repository registration.
		/// </summary>
		public override String ToString()
		{
			return this.Name;
		}

		/// <summary>
		/// Compares the RepositoryRegistration to another object.
		/// </summary>
		/// <returns>
		/// Returns true if the both objects are of the same type (a repository registration), 
		/// if all their properties are same and if it concerns the same objects. 
		/// </returns>
		public override Boolean Equals(object obj)
		{
			RepositoryRegistration foreignRegistration = obj as RepositoryRegistration;

			if (foreignRegistration == null)
				return false;

			if (ReferenceEquals(this, foreignRegistration))
				return true;

			// Tenant, authentication systems, applications and default settings take no part in
			// equality.
			return _name == foreignRegistration._name &&
				this.Description == foreignRegistration.Description &&
				this.Culture == foreignRegistration.Culture &&
				this.UseRemoting == foreignRegistration.UseRemoting &&
				this.ComputerName == foreignRegistration.ComputerName &&
				this.PortNumber == foreignRegistration.PortNumber &&
				_database == foreignRegistration._database;
		}

		/// <summary>
		/// Compares the RepositoryRegistration to another RepositoryRegistration.
		/// </summary>
		/// <returns>
		/// Returns true if both objects are the same object or if the Equals function 
		/// returns true. 
		/// </returns>
		public static Boolean operator ==(RepositoryRegistration a, RepositoryRegistration b)
		{
			// The reference checks come first so that a null on either side never reaches Equals.
			if (ReferenceEquals(a, null) && ReferenceEquals(b, null))
				return true;

			if (ReferenceEquals(a, null) || ReferenceEquals(b, null))
				return false;

			return a.Equals(b);
		}

		/// <summary>
		/// Compares the RepositoryRegistration to another RepositoryRegistration.
		/// </summary>
		/// <returns>
		/// Returns true if one of the two objects is different object or if the Equals function 
		/// returns false. 
		/// </returns>
		public static Boolean operator !=(RepositoryRegistration a, RepositoryRegistration b)
		{
			return !(a == b);
		}

		#endregion

		#region Internal methods

		internal Configuration Configuration
		{
			get;
			set;
		}

		#endregion

		#region Private methods

		internal void InitDefaults()
		{
			// Appends rather than replaces, so calling it twice on one instance duplicates both
			// applications and the empty authentication entry.
			this.Applications.AddRange(DorverenBiApplications.Applications);
			// Always add no authentication system, even if we are on the server side =>
			_authentications.Add(Guid.Empty);
		}

		internal RepositoryRegistration DeepCopy()
		{
			// The lists are copied, so edits to the copy's authentication systems or applications
			// do not reach this instance, though the application objects are shared. The copy
			// keeps the current version, so it never queries SSO, and its Configuration is not
			// set.
			var result = 
				new RepositoryRegistration()
				{
					Name = _name,
					Description = this.Description,
					Culture = this.Culture,
					UseRemoting = this.UseRemoting,
					ComputerName = this.ComputerName,
					PortNumber = this.PortNumber,
					Tenant = this.Tenant,
					_authentications = new List<Guid>(_authentications),
					Applications = new List<DorverenBiApplication>(this.Applications),
					IsDefault = this.IsDefault,
					DefaultProject = this.DefaultProject,
					DefaultProjectName = this.DefaultProjectName,
					DefaultReportCatalog = this.DefaultReportCatalog,
					DefaultReportCatalogName = this.DefaultReportCatalogName
				};

			result._database = _database.DeepCopy();
			return result;
		}

		internal void Save(XmlBuilder builder, Boolean alone, Boolean full)
		{
			// Export passes alone=true because its builder root is already CommonObjectStore;
			// otherwise this wraps the registration in its own element.
			if (!alone)
			{
				builder.BeginElement("CommonObjectStore");
			}

			{
				Int32 loadedVersion = Version;
				// Downgrade the version in order to have a valid xml file (it is loaded => no authentication system => This force downgrade to version 1 or 2) =>
				// Do it only in the current configuration file and in full mode.
				if (full && _loadedVersion < Version)
				{
					// In full mode an older file is written at the current version only if
					// authentication systems exist; reading AuthenticationSystems may first fill
					// them from SSO. Otherwise the old version is kept so the file still loads as
					// old. The result is stored back, which stops further SSO queries. Example:
					// loaded version 2 with two systems found writes 3; with none it writes 2.
					loadedVersion = AuthenticationSystems.Count > 0 ? Version : _loadedVersion;
					_loadedVersion = loadedVersion;
				}

				builder.AddElement<Int32>("Version", loadedVersion);
			}
			builder.AddElement<String>("Name", _name);
			builder.AddElement<String>("Description", this.Description);
			builder.AddElement<String>("Culture", this.Culture.Name);
			// Always written as "true"; Load does not read it back.
			builder.AddElement<String>("UsePrimaryDatabaseOnly", true.ToString().ToLower());
			// Lowercased because Boolean.ToString gives "True" or "False".
			builder.AddElement<String>("UseRemoting", this.UseRemoting.ToString().ToLower());
			builder.AddElement<String>("ComputerName", this.ComputerName);
			builder.AddElement<Int32>("PortNumber", this.PortNumber);
			
			builder.BeginElement("Databases");
			_database.Save(builder);
			builder.EndElement();

			// Extensions is written only in full mode. When it is absent, Load applies defaults,
			// so a non-full save reloads with all applications and as a non-default repository.
			if (full)
			{
				builder.BeginElement("Extensions");
				builder.AddElement<String>("Tenant", Tenant);
				builder.BeginElement("AuthenticationSystems");
				foreach (Guid provider in this.AuthenticationSystems)
				{
					builder.AddElement<Guid>("AuthenticationSystem", provider);
				}

				builder.EndElement();
				builder.BeginElement("Applications");
				// A complete selection is written as an empty Applications element, which Load
				// reads back as all known applications. Example: with three known applications,
				// three selected give an empty element and two selected give two Application
				// entries.
				if (this.Applications.Count < DorverenBiApplications.Applications.Count())
				{
					foreach (DorverenBiApplication app in this.Applications)
					{
						builder.AddElement<Guid>("Application", app.Id);
					}
				}

				builder.EndElement();

				// Load sets IsDefault true exactly when it finds this element.
				if (this.IsDefault)
				{
					builder.BeginElement("Default");
					builder.BeginElement("Project");
					builder.AddAttribute<Guid>("ID", this.DefaultProject);
					builder.AddAttribute<String>("Name", this.DefaultProjectName);
					builder.EndElement();
					builder.BeginElement("ReportCatalog");
					builder.AddAttribute<Guid>("ID", this.DefaultReportCatalog);
					builder.AddAttribute<String>("Name", this.DefaultReportCatalogName);
					builder.EndElement();
					builder.EndElement();
				}

				builder.EndElement();
			}

			if (!alone)
			{
				builder.EndElement();
			}
		}

		internal Int32 Load(XmlLoader loader)
		{
			// Name goes straight into the field without the blank-name check. An unknown culture
			// name makes GetCultureInfo throw.
			loader.ReadElement("Version", out _loadedVersion);
			loader.ReadElement("Name", out _name);
			loader.ReadElement<String>("Description", (value) => this.Description = value);
			loader.ReadElement<String>("Culture", (value) => this.Culture = System.Globalization.CultureInfo.GetCultureInfo(value));
			loader.ReadElement<Boolean>("UseRemoting", (value) => this.UseRemoting = value);
			loader.ReadElement<String>("ComputerName", (value) => this.ComputerName = value);
			loader.ReadElement<Int32>("PortNumber", (value) => this.PortNumber = value);
			// Reads the single Database element Save writes, into a new Database that replaces the
			// constructor's empty one.
			loader.SelectElement("Databases");
			loader.SelectElement("Database");
			_database = new Database();
			_database.Load(loader);
			loader.UnselectElement(); // Database
			loader.UnselectElement(); // Databases

			if (loader.SelectElement("Extensions"))
			{
				loader.ReadElement<String>("Tenant", (value) => { this.Tenant = value; });
				if (loader.SelectElement("AuthenticationSystems"))
				{
					loader.ForEachChildElement(() =>
					{
						Guid id;
						loader.ReadElement(out id);
						_authentications.Add(id);
					});

					loader.UnselectElement();
				}

				if (loader.SelectElement("Applications"))
				{
					// An empty Applications element means all known applications, matching Save.
					// IDs the known list does not resolve are dropped.
					if (loader.NodesCount == 0)
					{
						this.Applications.AddRange(DorverenBiApplications.Applications);
					}
					else
					{
						loader.ForEachChildElement(() =>
						{
							Guid id;
							loader.ReadElement(out id);
							var application = DorverenBiApplications.Get(id);
							if (application != null)
							{
								this.Applications.Add(application);
							}
						});
					}

					loader.UnselectElement();
				}

				if (loader.SelectElement("Default"))
				{
					loader.SelectElement("Project");
					loader.ReadAttribute<Guid>("ID", (value) => { this.DefaultProject = value; });
					loader.ReadAttribute<String>("Name", (value) => { this.DefaultProjectName = value; });
					loader.UnselectElement(); // Project
					loader.SelectElement("ReportCatalog");
					loader.ReadAttribute<Guid>("ID", (value) => { this.DefaultReportCatalog = value; });
					loader.ReadAttribute<String>("Name", (value) => { this.DefaultReportCatalogName = value; });
					loader.UnselectElement(); // ReportCatalog
					loader.UnselectElement(); // Default
					this.IsDefault = true;
				}

				loader.UnselectElement();
			}
			else
			{
				// Without Extensions, all applications are assumed and the registration is not a
				// default. For an older file the defaults' empty-Guid entry is then cleared, which
				// leaves the list empty so AuthenticationSystems can fill it from SSO.
				this.InitDefaults();
				this.IsDefault = false;
				// Loaded from a file made with the version 1 of the kernel => No authentication system 
				// but no "Extension" element (version 3 annonce it)
				if (_loadedVersion < Version)
				{
					// Do not keep only notthing like [00000000-0000-0000-0000-000000000000], keep completely clean :)
					_authentications.Clear();
				}
			}

			return _loadedVersion;
		}

		internal String ExportInternal(Boolean full)
		{
			// Exports always use full mode. The XML is encrypted here and ImportInternal decrypts
			// it.
			XmlBuilder builder = new XmlBuilder("CommonObjectStore", Version);
			this.Save(builder, true, full);
			return DWCryptographyInternal.Encrypt(builder.Result);
		}

		internal static RepositoryRegistration ImportInternal(String cryptedDefinition)
		{
			String decryptedDefinition = DWCryptographyInternal.Decrypt(cryptedDefinition);
			XmlLoader loader = new XmlLoader(decryptedDefinition);
			var reg = new RepositoryRegistration();
			Int32 loadedVersion = reg.Load(loader);
			// A definition with a version above Version is rejected with null rather than kept
			// partly understood. An imported registration has no parent Configuration.
			return loadedVersion > Version ? null : reg;
		}

		#endregion
	}
}
