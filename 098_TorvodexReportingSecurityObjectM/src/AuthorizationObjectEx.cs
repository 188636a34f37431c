/*
 * Adapts a stored authorization object to the user and group security interfaces, so one instance
 * serves as either, depending on its stored type. Role queries take a project or report catalog
 * and read the object's own role links for it. Effective roles add the roles of every group in
 * Groups and then drop duplicates. Groups is built once from the effective authorization groups
 * and then kept in a field.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.SecurityObjectModel
{
	internal class AuthorizationObjectEx : AuthorizationObject, IUser, IGroup
	{
		private SecuritySubSystem subSystem;
		private Groups groups;

		public AuthorizationObjectEx(SecuritySubSystem _subSystem, DataCollectionBase parent, bool readOnly)
			: base(parent, readOnly)
		{
			subSystem = _subSystem;
		}

		/// <summary>
		/// Explicit Group/GroupEx or User/UserEx types decide first. Any other type falls back to
		/// the AuthorizationObjectGroup classification, and Unknown is returned when neither
		/// matches.
		/// </summary>
		public SecurityEntityType Type
		{
			get
			{
				switch (AuthorizationObjectTypeEnum)
				{
					case EAuthorizationObjectType.Group:
					case EAuthorizationObjectType.GroupEx:
						return SecurityEntityType.Group;
					case EAuthorizationObjectType.User:
					case EAuthorizationObjectType.UserEx:
						return SecurityEntityType.User;
					default:
						switch (AuthorizationObjectGroup)
						{
							case AuthorizationObjectGroupEnum.Group:
								return SecurityEntityType.Group;
							case AuthorizationObjectGroupEnum.User:
								return SecurityEntityType.User;
						}

						return SecurityEntityType.Unknown;
				}
			}
		}

		public ISsoProvider SsoType
		{
			get
			{
				// Looks up the connection's SSO provider collection by the SsoType of this
				// object's type.
				return subSystem.Connection.SsoProviders[AuthorizationObjectType.SsoType];
			}
		}

		public IRoles GetRoles(IProject project)
		{
			// A project that is not a Project is passed on as null, and the `as` cast yields null
			// if the returned collection is not an IRoles.
			return ProjectRoleAuthorizationObjects(project as Project) as IRoles;
		}

		public IRoles GetRoles(IReportCatalog catalog)
		{
			return ReportingRoleAuthorizationObjects(catalog as AlnoLix.Tree.Reporting) as IRoles;
		}

		public IEnumerable<IRole> GetEffectiveRoles(IProject project)
		{
			// Direct roles come first, then group roles. Distinct keeps the first occurrence, so a
			// role held both directly and through a group appears once.
			return GetEffectiveRolesInt(project).Distinct();
		}

		public IEnumerable<IRole> GetEffectiveRoles(IReportCatalog catalog)
		{
			return GetEffectiveRolesInt(catalog).Distinct();
		}

		public IGroups Groups
		{
			get
			{
				// Built on first access and only assigned here, so later membership changes are
				// not seen by this instance.
				if (groups == null)
				{
					groups = new Groups(GetEffectiveAuthorizationGroups());
				}

				return groups;
			}
		}

		public T Service<T>() where T : class
		{
			return DWCoreObjectUpdater.StandardServices<T>(this, typeof(AuthorizationObject));
		}

		public override string ToString()
		{
			return Name;
		}

		/// <summary>
		/// This is an iterator, so nothing runs, including GetRoles, until the sequence is
		/// enumerated.
		/// </summary>
		public IEnumerable<IRole> GetEffectiveRolesInt(IProject project)
		{
			IRoles roles = GetRoles(project);

			foreach (IRole role in roles)
			{
				yield return role;
			}
			foreach (IGroup group in Groups)
			{
				foreach (IRole role in group.GetRoles(project))
				{
					yield return role;
				}
			}
		}

		public IEnumerable<IRole> GetEffectiveRolesInt(IReportCatalog catalog)
		{
			IRoles roles = GetRoles(catalog);

			foreach (IRole role in roles)
			{
				yield return role;
			}
			foreach (IGroup group in Groups)
			{
				foreach (IRole role in group.GetRoles(catalog))
				{
					yield return role;
				}
			}
		}

		#region IAuthorizationObject Members

		Guid ISecurityEntity.ID
		{
			get { return ID; }
		}

		string ISecurityEntity.Name
		{
			get { return Name; }
		}

		string ISecurityEntity.Description
		{
			get { return Description; }
		}

		#endregion
	}
}
