using AlnoLix.Tree;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>A role of a project, seen as <see cref="IRole"/> (its id, name and description).</summary>
	internal class ProjectRoleEx : ProjectRole, IRole
	{
		public ProjectRoleEx(DataCollectionBase parent, bool readOnly)
			: base(parent, readOnly)
		{
		}

		public override string ToString()
		{
			return Name;
		}
	}

	/// <summary>A role of a report catalog, seen as <see cref="IRole"/>.</summary>
	internal class ReportingRoleEx : ReportingRole, IRole
	{
		public ReportingRoleEx(DataCollectionBase parent, bool readOnly)
			: base(parent, readOnly)
		{
		}

		public override string ToString()
		{
			return Name;
		}
	}
}
