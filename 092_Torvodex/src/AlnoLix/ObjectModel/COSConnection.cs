using System;
using AlnoLix.Tree;
using Torvodex.Reporting.Common;

namespace AlnoLix.ObjectModel
{
	/// <summary>
	/// Connection of the object model to one repository (COS): the tree root opened on it, its
	/// projects as <see cref="ProjectsEx"/> and the security subsystem.
	/// </summary>
	public class COSConnection : ICOSConnection
	{
		private readonly IApplicationConnection parent;
		private readonly Root root;

		/// <summary>
		/// Opens the object model on a root: unless the host has installed a project class factory
		/// before, the tree creates its classes through a ClassFactoryProjectEx of this connection.
		/// </summary>
		public COSConnection ( IApplicationConnection parent, Root root )
		{
			this.parent = parent;
			this.root = root;
			if ( !root.Factory.IsClassFactoryProjectSet() ) {
				root.Factory.SetClassFactoryProject( new ClassFactoryProjectEx ( this ) );
			}
		}

		public IApplicationConnection Parent { get { return parent; } }

		public Root Root { get { return root; } }

		public ISubSystem SecuritySubSystem { get; set; }

		/// <summary>The login the connection was opened with; the repository's own (legacy) login unless the host sets another.</summary>
		public IAuthentication Authentication { get; set; } = new Authentication ( SsoType.Legacy );

		public IProjects Projects
		{
			get
			{
				return root.Projects as IProjects;
			}
		}
	}
}
