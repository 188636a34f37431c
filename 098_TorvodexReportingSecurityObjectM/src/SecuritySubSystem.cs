using System;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Common.ObjectModel;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>What the security subsystem reads from its repository connection: the tree root and the SSO providers.</summary>
	public class SecurityConnection
	{
		private readonly Root root;
		private readonly COSConnection cos;
		private readonly SsoProviderCollection ssoProviders = new SsoProviderCollection();

		public SecurityConnection(Root root)
		{
			this.root = root;
		}

		/// <summary>The security connection of an object model connection (on its root).</summary>
		public SecurityConnection(COSConnection cos)
			: this(cos.Root)
		{
			this.cos = cos;
		}

		/// <summary>The object model connection this one belongs to (null when opened on a bare root).</summary>
		public COSConnection COSConnection
		{
			get { return cos; }
		}

		public Root Root
		{
			get { return root; }
		}

		public SsoProviderCollection SsoProviders
		{
			get { return ssoProviders; }
		}
	}

	/// <summary>The SSO providers of a connection by id; an unknown id gives null.</summary>
	public class SsoProviderCollection
	{
		private readonly Dictionary<Guid, ISsoProvider> providers = new Dictionary<Guid, ISsoProvider>();

		public void Add(ISsoProvider provider)
		{
			providers[provider.ID] = provider;
		}

		public ISsoProvider this[Guid id]
		{
			get
			{
				ISsoProvider provider;
				providers.TryGetValue(id, out provider);
				return provider;
			}
		}
	}

	/// <summary>
	/// The security subsystem of a repository connection: which permissions exist for each kind of
	/// object (by the permission type of the repository's permissions), and the roles of projects
	/// and catalogs. Opened on an object model connection it is that connection's SecuritySubSystem,
	/// which answers the common subsystem of the connection's projects.
	/// </summary>
	public class SecuritySubSystem : ISecuritySubSystem, ISubSystem, ICommonSubSystem, IContextObjects
	{
		private static readonly Guid id = new Guid("2E7D9B41-6C0A-4F3E-8B25-D1A4C7E9F360");

		private readonly SecurityConnection connection;
		private readonly IMessageStack messageStack;

		public SecuritySubSystem(SecurityConnection connection, IMessageStack messageStack)
		{
			this.connection = connection;
			this.messageStack = messageStack;
			// From now on the tree of the connection creates the users, groups, permissions and
			// roles of this subsystem (and the projects and catalogs of the object model).
			connection.Root.Factory.SetClassFactoryProject(new ClassFactorySecurityEx(connection.COSConnection, this));
			if (connection.COSConnection != null)
				connection.COSConnection.SecuritySubSystem = this;
		}

		public Guid ID
		{
			get { return id; }
		}

		public SubSystemType Type
		{
			get { return SubSystemType.Common; }
		}

		/// <summary>The subsystem holds no context objects: none is found.</summary>
		public IContextObjects ContextObjects
		{
			get { return this; }
		}

		public IContextObject Find(ContextObjectID id)
		{
			return null;
		}

		public IContextObject Find(ContextObjectID id, IContextObject context)
		{
			return null;
		}

		/// <summary>The variables belong to a project, not to the connection: not held here.</summary>
		public IVariables Variables
		{
			get { throw new NotSupportedException("The security subsystem holds no project variables."); }
		}

		/// <summary>The string table of the application's project (null where there is no project).</summary>
		public IStrings Strings
		{
			get
			{
				Project project = ApplicationProject;
				return project == null ? null : new ProjectStringsEx(project, Language as ProjectLanguage);
			}
		}

		/// <summary>
		/// The language of the application's project that its strings are shown in (the one of the
		/// project's string culture); null where the project has no such language.
		/// </summary>
		public ILanguage Language
		{
			get
			{
				Project project = ApplicationProject;
				if (project == null)
					return null;
				foreach (ProjectLanguage language in project.ProjectLanguages)
					if (string.Equals(language.Culture, project.SharedStringCulture, StringComparison.OrdinalIgnoreCase))
						return language as ILanguage;
				return null;
			}
		}

		/// <summary>The project the application connection works in (null where none).</summary>
		private Project ApplicationProject
		{
			get
			{
				COSConnection cos = connection.COSConnection;
				if (cos == null || cos.Parent == null || cos.Parent.Project == null)
					return null;
				return cos.Parent.Project.Service<Project>();
			}
		}

		/// <summary>Shared media belong to a project: none are held here.</summary>
		public System.Collections.Generic.IEnumerable<ISharedMedium> SharedMedia
		{
			get { throw new NotSupportedException("The security subsystem holds no shared media."); }
		}

		/// <summary>Raised when the language of the connection changes.</summary>
		public event EventHandler<LanguageEventArgs> LanguageChanged;

		public SecurityConnection Connection
		{
			get { return connection; }
		}

		public IMessageStack MessageStack
		{
			get { return messageStack; }
		}

		public IPermissions GetAvailablePermissions(SecurityObject type)
		{
			Guid permissionType;
			switch (type)
			{
				case SecurityObject.Project:
					permissionType = PermissionTypeID.ProjectPermission;
					break;
				case SecurityObject.Catalog:
					permissionType = PermissionTypeID.ReportCatalogPermission;
					break;
				default:
					permissionType = PermissionTypeID.ObjectPermission;
					break;
			}
			return new PermissionsEx(connection.Root.Permissions.Values<Permission>()
				.Where(p => p.Type == permissionType).OfType<IPermission>(), type);
		}

		public IRoles GetProjectRoles(IProject project)
		{
			Project tree = project as Project;
			return tree == null ? null : tree.ProjectRoles as IRoles;
		}

		public IRoles GetCatalogRoles(IReportCatalog catalog)
		{
			AlnoLix.Tree.Reporting reporting = catalog as AlnoLix.Tree.Reporting;
			return reporting == null ? null : reporting.ReportingRoles as IRoles;
		}
	}
}
