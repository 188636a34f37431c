using AlnoLix.Tree;

namespace AlnoLix.ObjectModel
{
	/// <summary>
	/// Project class factory of the reporting object model: the tree creates its projects
	/// collection and projects as <see cref="ProjectsEx"/> and <see cref="ProjectEx"/> of one
	/// COSConnection. The reporting libraries above derive from it for their own classes.
	/// </summary>
	public class ClassFactoryProjectEx : ClassFactoryProject
	{
		private readonly COSConnection cos;

		protected internal ClassFactoryProjectEx(COSConnection cos)
		{
			this.cos = cos;
		}

		public COSConnection Connection
		{
			get { return cos; }
		}

		protected override Projects CreateProjects(DataObjectBase Parent, bool ReadOnly)
		{
			return new ProjectsEx(Parent, cos);
		}

		protected override Project CreateProject(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ProjectEx(Parent, cos);
		}
	}
}
