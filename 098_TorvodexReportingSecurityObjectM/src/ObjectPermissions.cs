/*
 * Holds the role and user permission assignments of one secured repository object in two in-memory
 * dictionaries. These are filled from stored combination rows, each pairing one role or user with
 * one permission. Derived classes supply the object type, the data collections, the mapping from a
 * row to its entity and permission, row creation and effective-rights calculation. Add and remove
 * change the stored rows, undeleting a trashed row where one matches. Update writes every row
 * inside one transaction, and Refresh clears the dictionaries, reloads the collections and
 * rebuilds them. Failures go onto the security subsystem's message stack and come back as null or
 * false.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>
	/// Non-generic base exposing add and remove without the three row type arguments.
	/// </summary>
	internal abstract class ObjectPermissions
	{
		internal abstract IPermission AddPermission(EntityPermissions permissions, IPermission permission);
		internal abstract bool RemovePermission(EntityPermissions permissions);
		internal abstract bool RemovePermission(EntityPermissions permissions, IPermission permission);
	}

	internal abstract class ObjectPermissions<T, TPermRole, TPermUser> : ObjectPermissions, IObjectPermissions
		where T : DataObjectBase
		where TPermRole : DataObjectBase
		where TPermUser : DataObjectBase
	{
		protected ISecuritySubSystem security;
		protected T parent;
		protected RoleObjectPermissions<T, TPermRole, TPermUser> roles;
		protected UserObjectPermissions<T, TPermRole, TPermUser> users;

		protected ObjectPermissions(ISecuritySubSystem _security, T _parent)
		{
			security = _security;
			parent = _parent;

			// Overrides of RolePerms and UserPermissionsData are called here, before any derived
			// constructor body runs, so they may only depend on state already set at that point.
			roles = new RoleObjectPermissions<T, TPermRole, TPermUser>(this);
			users = new UserObjectPermissions<T, TPermRole, TPermUser>(this);

			roles.Load(RolePerms);
			users.Load(UserPermissionsData.Values<TPermUser>());
		}

		#region IObjectPermissions Members

		public ISecuritySubSystem Parent
		{
			get { return security; }
		}

		/// <summary>
		/// Projects and catalogs are their own security root, and every other object type resolves
		/// to its Catalog.
		/// </summary>
		public IRepositoryObject SecurityRoot
		{
			get
			{
				switch (Type)
				{
					case SecurityObject.Project:
					case SecurityObject.Catalog:
						return parent as IRepositoryObject;
					default:
						return Catalog as IRepositoryObject;
				}
			}
		}

		public IPermissions AvailablePermissions
		{
			get
			{
				return security.GetAvailablePermissions(Type);
			}
		}

		public IRoles AvailableRoles
		{
			get
			{
				IRoles roles;

				switch (Type)
				{
					case SecurityObject.Project:
						roles = security.GetProjectRoles(parent as IProject);
						break;
					case SecurityObject.Catalog:
						roles = security.GetCatalogRoles(parent as IReportCatalog);
						break;
					default:
						roles = security.GetCatalogRoles(Catalog as IReportCatalog);
						break;
				}

				return roles;
			}
		}

		public IRoleObjectPermissions RolePermissions
		{
			get { return roles; }
		}

		public IUserObjectPermissions UserPermissions
		{
			get { return users; }
		}

		/// <summary>
		/// Returns null only for a null entity. A role, group or user goes to the matching
		/// GetEffective. An authorization object of Unknown type leaves the inner set null, which
		/// is still wrapped in a PermissionsEx for this object's type.
		/// </summary>
		public IPermissions GetEffectivePermissions(ISecurityEntity entity)
		{
			if (entity == null)
			{
				return null;
			}

			Permissions permissions = null;

			if (entity is IRole)
			{
				permissions = GetEffective(entity as IRole);
			}
			else
			{
				var aoEntity = entity as IAuthorizationObject;

				if (aoEntity.Type == SecurityEntityType.Group)
				{
					permissions = GetEffective(aoEntity as IGroup);
				}
				else if (aoEntity.Type == SecurityEntityType.User)
				{
					permissions = GetEffective(aoEntity as IUser);
				}
			}

			return new PermissionsEx(permissions, Type);
		}

		public bool Refresh()
		{
			// Clearing comes first because Load only adds. If any step throws, the method returns
			// false without raising Refreshed, and the dictionaries may stay empty or partly
			// filled.
			try
			{
				roles.Clear();
				users.Clear();

				RefreshInternal();

				roles.Load(RolePerms);
				users.Load(UserPermissionsData.Values<TPermUser>());
			}
			catch (Exception ex)
			{
				security.MessageStack.Add(ex);

				return false;
			}

			if (Refreshed != null)
			{
				Refreshed(this, EventArgs.Empty);
			}

			return true;
		}

		public bool Update()
		{
			try
			{
				// All role rows and then all user rows are written inside one transaction on the
				// parent's root. A failure rolls back every row, returns false and skips Updated.
				parent.Root().BeginTransaction(PreclaimList);
				foreach (TPermRole permission in RolePerms)
				{
					permission.Update(true);
				}
				foreach (TPermUser permission in UserPermissionsData.Values<TPermUser>())
				{
					permission.Update(true);
				}
				
				parent.Root().CommitTransaction();
			}
			catch (Exception ex)
			{
				security.MessageStack.Add(ex);
				parent.Root().RollbackTransaction();

				return false;
			}

			if (Updated != null)
			{
				Updated(this, EventArgs.Empty);
			}

			return true;
		}

		public event EventHandler<EventArgs> Refreshed;
		public event EventHandler<EventArgs> Updated;

		#endregion

		internal override IPermission AddPermission(EntityPermissions permissions, IPermission permission)
		{
			if (permissions == null)
			{
				return null;
			}
			if (permission == null)
			{
				return null;
			}

			try
			{
				// NoRights excludes every other permission. Adding it removes all existing ones
				// first, and adding anything else deletes NoRights from the entity's set.
				if (permission.ID == PermissionID.ObjectPermission.NoRights)
				{
					foreach(IPermission p in permissions.Permissions)
					{
						RemovePermission(permissions, p);
					}
					permissions.Clear();
				}
				else
				{
					permissions.Delete(parent.Root().Permissions[PermissionID.ObjectPermission.NoRights] as IPermission);
				}

				// A previously deleted row for the same entity and permission is undeleted instead
				// of creating a new one, and only the first match is used. Entities that are not
				// roles are treated as users.
				if (permissions.Entity is IRole)
				{
					if (RolePermissionsTrash != null)
					{
						foreach (TPermRole p in RolePermsTrash.Where(rp => GetEntity(rp) == permissions.Entity && GetPermission(rp) == permission))
						{
							p.Undelete(true);
							return permission;
						}
					}
				}
				else
				{
					if (UserPermissionsTrash != null)
					{
						foreach (TPermUser p in UserPermissionsTrash.Values<TPermUser>().Where(up => GetEntity(up) == permissions.Entity && GetPermission(up) == permission))
						{
							p.Undelete(true);
							return permission;
						}
					}
				}

				// Reached only when no trashed row matched.
				CreateCombination<ISecurityEntity>(permissions.Entity, permission as Permission);
			}
			catch (Exception ex)
			{
				security.MessageStack.Add(ex);

				return null;
			}

			return permission;
		}

		internal override bool RemovePermission(EntityPermissions permissions)
		{
			// Stops at the first permission that cannot be removed and returns false, leaving the
			// entity's dictionary entry in place. The entry is dropped only after every permission
			// was removed.
			foreach (IPermission p in permissions.Permissions)
			{
				if (!RemovePermission(permissions, p))
				{
					return false;
				}
			}

			if (permissions.Entity is IRole)
			{
				roles.Remove(permissions.Entity as IRole);
			}
			else
			{
				users.Remove(permissions.Entity as IUser);
			}

			return true;
		}

		internal override bool RemovePermission(EntityPermissions permissions, IPermission permission)
		{
			if (permissions == null)
			{
				return false;
			}
			if (permission == null)
			{
				return false;
			}

			try
			{
				// Deletes the first stored row matching both entity and permission and returns
				// true. Returns false when no row matches or the delete throws.
				if (permissions.Entity is IRole)
				{
					foreach (TPermRole p in RolePerms.Where(rp => GetEntity(rp) == permissions.Entity && GetPermission(rp) == permission))
					{
						p.Delete(true);

						return true;
					}
				}
				else
				{
					foreach (TPermUser p in UserPermissionsData.Values<TPermUser>().Where(up => GetEntity(up) == permissions.Entity && GetPermission(up) == permission))
					{
						p.Delete(true);

						return true;
					}
				}
			}
			catch (Exception ex)
			{
				security.MessageStack.Add(ex);
			}

			return false;
		}

		public override string ToString()
		{
			return parent.ToString();
		}

		#region IObjectPermissions Abstract Members

		public abstract SecurityObject Type { get; }

		protected abstract string[] PreclaimList { get; }
		protected abstract DataCollectionBase UserPermissionsData { get; }
		protected abstract DataCollectionBase UserPermissionsTrash { get; }

		#endregion

		#region IImplementationStrategy Abstract Members

		/// <summary>
		/// Map a stored combination row to the role or user and the permission it links. Load and
		/// the add and remove lookups depend on these.
		/// </summary>
		internal abstract IRole GetEntity(TPermRole combination);
		internal abstract IUser GetEntity(TPermUser combination);
		internal abstract IPermission GetPermission(TPermRole combination);
		internal abstract IPermission GetPermission(TPermUser combination);

		protected abstract void CreateCombination<TEntity>(TEntity entity, Permission permission)
			where TEntity : ISecurityEntity;

		#endregion

		#region IEffectiveRights Abstract Members

		protected abstract Permissions GetEffective(IRole role);
		protected abstract Permissions GetEffective(IGroup group);
		protected abstract Permissions GetEffective(IUser user);

		#endregion

		#region Implementation Specific Methods, Properties and Fields

		/// <summary>
		/// The base returns null. Derived classes that store role permissions override this or
		/// RolePerms, since RolePerms and RefreshInternal read it.
		/// </summary>
		protected virtual DataCollectionBase RolePermissionsData
		{
			get
			{
				return null;
			}
		}
		protected virtual DataCollectionBase RolePermissionsTrash
		{
			get
			{
				return null;
			}
		}

		protected virtual AlnoLix.Tree.Reporting Catalog
		{
			get
			{
				return null;
			}
		}

		protected virtual IEnumerable<TPermRole> RolePerms
		{
			get
			{
				return RolePermissionsData.Values<TPermRole>();
			}
		}

		protected virtual IEnumerable<TPermRole> RolePermsTrash
		{
			get
			{
				return RolePermissionsTrash.Values<TPermRole>();
			}
		}

		/// <summary>
		/// Reloads both stored collections. Refresh calls it between clearing and rebuilding the
		/// dictionaries.
		/// </summary>
		protected virtual void RefreshInternal()
		{
			RolePermissionsData.Refresh(true);
			UserPermissionsData.Refresh(true);
		}

		#endregion
	}
}
