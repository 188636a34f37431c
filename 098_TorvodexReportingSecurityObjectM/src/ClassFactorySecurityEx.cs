using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.ObjectModel.Internal;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>
	/// Project class factory of the security object model: beside the projects and catalogs of the
	/// reporting object model, users and groups, permissions, roles and role assignments, and a
	/// project's languages and strings are created as the classes of this library, bound to one security subsystem.
	/// </summary>
	public class ClassFactorySecurityEx : ClassFactoryObjectModelEx
	{
		private readonly SecuritySubSystem subSystem;

		protected internal ClassFactorySecurityEx(COSConnection cos, SecuritySubSystem subSystem)
			: base(cos)
		{
			this.subSystem = subSystem;
		}

		protected override AuthorizationObject CreateAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
		{
			return new AuthorizationObjectEx(subSystem, Parent, ReadOnly);
		}

		protected override Permission CreatePermission(DataCollectionBase Parent, bool ReadOnly)
		{
			return new PermissionEx(Parent, ReadOnly);
		}

		protected override ProjectRole CreateProjectRole(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ProjectRoleEx(Parent, ReadOnly);
		}

		protected override ReportingRole CreateReportingRole(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ReportingRoleEx(Parent, ReadOnly);
		}

		protected override ProjectRoleAuthorizationObjects CreateProjectRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
		{
			return new ProjectRoleAuthorizationObjectsEx(Parent, ReadOnly);
		}

		protected override ReportingRoleAuthorizationObjects CreateReportingRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
		{
			return new ReportingRoleAuthorizationObjectsEx(Parent, ReadOnly);
		}

		protected override ProjectRoles CreateProjectRoles(DataObjectBase Parent, bool ReadOnly)
		{
			return new ProjectRolesEx(Parent, ReadOnly);
		}

		protected override ReportingReport CreateReportingReport(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ReportingReportTemplateEx(Parent, ReadOnly);
		}

		protected override ProjectLanguage CreateProjectLanguage(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ProjectLanguageEx(Parent, ReadOnly);
		}

		protected override ProjectSharedString CreateProjectSharedString(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ProjectSharedStringEx(Parent, ReadOnly);
		}

		protected override ReportingRoles CreateReportingRoles(DataObjectBase Parent, bool ReadOnly)
		{
			return new ReportingRolesEx(Parent, ReadOnly);
		}
	}
}
