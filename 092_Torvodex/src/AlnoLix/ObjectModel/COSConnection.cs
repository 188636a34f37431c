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
		private ProjectsEx projects;

		public COSConnection ( IApplicationConnection parent, Root root )
		{
			this.parent = parent;
			this.root = root;
		}

		public IApplicationConnection Parent { get { return parent; } }

		public Root Root { get { return root; } }

		public ISubSystem SecuritySubSystem { get; set; }

		public IProjects Projects
		{
			get
			{
				if ( projects == null ) {
					projects = new ProjectsEx ( null, this );
				}
				return projects;
			}
		}
	}
}
