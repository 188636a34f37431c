/*
 * Declares the contracts of the security model (entity kinds, roles, groups, permissions and
 * per-object permissions) and the internal collections behind them. Groups and PermissionsEx copy
 * their members once, when they are built, from a repository collection. EntityPermissions keeps a
 * local list of one entity's permissions, but Add and Remove first go through the owning
 * ObjectPermissions and change the list only by its result. The Values<T> extension reads any tree
 * collection as one type, and the collections above rely on it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>
	/// Unknown comes first, so it is value 0 and the default of a field of this type.
	/// </summary>
	public enum SecurityEntityType
	{
		Unknown,
		User,
		Group,
		Role
	}

	/// <summary>Kind of a permission as the client shows it.</summary>
	public enum PermissionType
	{
		Unknown,
		NoPermission
	}

	/// <summary>The kinds of object permissions are set on.</summary>
	public enum SecurityObject
	{
		Project,
		Catalog,
		Folder,
		Report
	}

	/// <summary>A user, group or role permissions are given to.</summary>
	public interface ISecurityEntity
	{
		Guid ID { get; }
		string Name { get; }
		string Description { get; }
	}

	public interface IRole : ISecurityEntity
	{
	}

	public interface IRoles : IEnumerable<IRole>
	{
		IRole this[int index] { get; }
		IRole this[Guid id] { get; }
		int Count { get; }
		bool Refresh();
		event EventHandler<EventArgs> Refreshed;
	}

	/// <summary>The single-sign-on provider a user or group comes from.</summary>
	public interface ISsoProvider
	{
		Guid ID { get; }
		string Name { get; }
	}

	/// <summary>A user or group of the repository.</summary>
	public interface IAuthorizationObject : ISecurityEntity
	{
		SecurityEntityType Type { get; }
		ISsoProvider SsoType { get; }
		IGroups Groups { get; }
		IRoles GetRoles(IProject project);
		IRoles GetRoles(IReportCatalog catalog);
		IEnumerable<IRole> GetEffectiveRoles(IProject project);
		IEnumerable<IRole> GetEffectiveRoles(IReportCatalog catalog);
	}

	public interface IUser : IAuthorizationObject
	{
	}

	public interface IGroup : IAuthorizationObject
	{
	}

	public interface IGroups : IEnumerable<IGroup>
	{
		int Count { get; }
	}

	/// <summary>The groups a user belongs to (directly or through other groups).</summary>
	internal class Groups : IGroups
	{
		private readonly List<IGroup> groups;

		/// <summary>
		/// A null collection gives an empty list (Count 0). Only the IGroup members are kept, and
		/// any other member is dropped without notice. The list is a snapshot, so later changes to
		/// the repository collection do not show here.
		/// </summary>
		public Groups(AuthorizationObjects authorizationObjects)
		{
			groups = new List<IGroup>();
			if (authorizationObjects != null)
			{
				foreach (object entry in authorizationObjects)
				{
					// Keyed tree collections enumerate as DictionaryEntry pairs, so the stored
					// object is taken from Value. Plain collections yield the object itself.
					object value = entry is DictionaryEntry ? ((DictionaryEntry)entry).Value : entry;
					IGroup group = value as IGroup;
					if (group != null)
						groups.Add(group);
				}
			}
		}

		public int Count
		{
			get { return groups.Count; }
		}

		public IEnumerator<IGroup> GetEnumerator()
		{
			return groups.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	public interface IPermission
	{
		Guid ID { get; }
		string Name { get; }
		PermissionType Type { get; }
		string LocalizedName { get; }
		string Description { get; }
	}

	public interface IPermissions : IEnumerable<IPermission>
	{
		int Count { get; }
		bool Contains(Guid permissionID);
	}

	/// <summary>Permissions of one kind of object, out of a repository permission collection.</summary>
	internal class PermissionsEx : IPermissions
	{
		private readonly List<IPermission> permissions = new List<IPermission>();
		private readonly SecurityObject type;

		/// <summary>
		/// Duplicates are removed by the items' default equality. The type is only stored as a
		/// label, and no filtering by it happens here, so callers such as GetAvailablePermissions
		/// must pass permissions of that kind already.
		/// </summary>
		public PermissionsEx(IEnumerable<IPermission> permissions, SecurityObject type)
		{
			this.type = type;
			if (permissions != null)
				this.permissions.AddRange(permissions.Distinct());
		}

		/// <summary>
		/// Going through Values&lt;IPermission&gt; skips any member of the tree collection that is
		/// not an IPermission. A null collection yields an empty set.
		/// </summary>
		public PermissionsEx(Permissions permissions, SecurityObject type)
			: this(permissions == null ? null : permissions.Values<IPermission>(), type)
		{
		}

		public SecurityObject Type
		{
			get { return type; }
		}

		public int Count
		{
			get { return permissions.Count; }
		}

		/// <summary>
		/// Matches by ID, not by object. Two different objects with the same ID both stay in the
		/// list after Distinct (Count 2), and Contains finds either.
		/// </summary>
		public bool Contains(Guid permissionID)
		{
			return permissions.Any(p => p.ID == permissionID);
		}

		public IEnumerator<IPermission> GetEnumerator()
		{
			return permissions.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	/// <summary>The security subsystem: available permissions and roles per kind of object.</summary>
	public interface ISecuritySubSystem
	{
		IMessageStack MessageStack { get; }
		IPermissions GetAvailablePermissions(SecurityObject type);
		IRoles GetProjectRoles(IProject project);
		IRoles GetCatalogRoles(IReportCatalog catalog);
	}

	/// <summary>Permissions of an object (project, catalog …) for roles and users.</summary>
	public interface IObjectPermissions
	{
		ISecuritySubSystem Parent { get; }
		IRepositoryObject SecurityRoot { get; }
		IPermissions AvailablePermissions { get; }
		IRoles AvailableRoles { get; }
		IRoleObjectPermissions RolePermissions { get; }
		IUserObjectPermissions UserPermissions { get; }
		IPermissions GetEffectivePermissions(ISecurityEntity entity);
		bool Refresh();
		bool Update();
		event EventHandler<EventArgs> Refreshed;
		event EventHandler<EventArgs> Updated;
	}

	/// <summary>The permissions one entity has on one object.</summary>
	public interface IEntityPermissions : IEnumerable<IPermission>
	{
		ISecurityEntity Entity { get; }
		IPermission Add(IPermission permission);
		bool Remove(IPermission permission);
	}

	public interface IRolePermissions : IEntityPermissions
	{
		IRole Role { get; }
	}

	public interface IUserPermissions : IEntityPermissions
	{
		IUser User { get; }
	}

	public interface IRoleObjectPermissions : IEnumerable<IRolePermissions>
	{
		IRolePermissions this[IRole role] { get; }
		IRolePermissions Add(IRole role);
	}

	public interface IUserObjectPermissions : IEnumerable<IUserPermissions>
	{
		IUserPermissions this[IUser user] { get; }
		IUserPermissions Add(IUser user);
	}

	/// <summary>
	/// The permissions of one entity on the object of <see cref="ObjectPermissions"/>: adding and
	/// removing goes through the object, which writes the repository combinations.
	/// </summary>
	internal abstract class EntityPermissions : IEntityPermissions
	{
		/// <summary>
		/// The object whose AddPermission and RemovePermission write the change for this entity.
		/// </summary>
		private readonly ObjectPermissions parent;
		private readonly ISecurityEntity entity;
		private readonly List<IPermission> permissions = new List<IPermission>();

		protected EntityPermissions(ObjectPermissions parent, ISecurityEntity entity)
		{
			this.parent = parent;
			this.entity = entity;
		}

		public ISecurityEntity Entity
		{
			get { return entity; }
		}

		/// <summary>A copy, so that removing while walking it is safe.</summary>
		public IList<IPermission> Permissions
		{
			get { return permissions.ToList(); }
		}

		/// <summary>
		/// Ignores null and a permission already in the list, so loading the same permission twice
		/// does not duplicate it.
		/// </summary>
		internal void AddInternal(IPermission permission)
		{
			if (permission != null && !permissions.Contains(permission))
				permissions.Add(permission);
		}

		/// <summary>
		/// The list takes whatever AddPermission returns, not the argument. If it returns null, the
		/// list is unchanged and null is returned.
		/// </summary>
		public IPermission Add(IPermission permission)
		{
			IPermission added = parent.AddPermission(this, permission);
			AddInternal(added);
			return added;
		}

		/// <summary>
		/// The local list changes only after the parent reports success. On false both stay as they
		/// were.
		/// </summary>
		public bool Remove(IPermission permission)
		{
			if (!parent.RemovePermission(this, permission))
				return false;
			permissions.Remove(permission);
			return true;
		}

		/// <summary>Removes a permission from the repository and from this list.</summary>
		internal void Delete(IPermission permission)
		{
			// Checking the local list first means a permission this entity does not hold causes no
			// call to the parent.
			if (permission != null && permissions.Contains(permission))
				Remove(permission);
		}

		/// <summary>
		/// Empties only the local list and writes nothing to the repository, so it suits reloading
		/// rather than revoking.
		/// </summary>
		internal void Clear()
		{
			permissions.Clear();
		}

		public IEnumerator<IPermission> GetEnumerator()
		{
			return permissions.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	internal class RolePermissions : EntityPermissions, IRolePermissions
	{
		public RolePermissions(ObjectPermissions parent, IRole role)
			: base(parent, role)
		{
		}

		public IRole Role
		{
			// The cast holds because the constructor only accepts an IRole.
			get { return (IRole)Entity; }
		}
	}

	internal class UserPermissions : EntityPermissions, IUserPermissions
	{
		public UserPermissions(ObjectPermissions parent, IUser user)
			: base(parent, user)
		{
		}

		public IUser User
		{
			// The cast holds because the constructor only accepts an IUser.
			get { return (IUser)Entity; }
		}
	}
}

namespace AlnoLix.Tree
{
	/// <summary>The members of a tree collection as one type.</summary>
	public static class DataCollectionValues
	{
		/// <summary>
		/// Lazy, so the collection is walked again on every enumeration. Null members fail the type
		/// test and are skipped.
		/// </summary>
		public static IEnumerable<T> Values<T>(this DataCollectionBase collection)
		{
			foreach (object entry in collection)
			{
				object value = entry is DictionaryEntry ? ((DictionaryEntry)entry).Value : entry;
				if (value is T)
					yield return (T)value;
			}
		}
	}
}
