/*
 * Tracks one security entity's permissions on an object, possibly inherited from a parent object.
 * While securityParent is set, Permissions is the inherited set. The first AddPermission or
 * RemovePermission copies that set into one made by CreateOwnPermissions, keeping only the
 * permissions the object allows, and ends inheritance.
 */
using AlnoLix.ObjectModel;
using Torvodex.Reporting.SecurityObjectModel;

namespace Torvodex.Reporting.Forms
{
	internal abstract class SecurityContext
	{
		protected IObjectPermissions objectPermissions;

		protected IEntityPermissions permissions;

		protected INamedRepositoryObject securityParent;

		public ISecurityEntity Entity { get; private set; }

		public IEntityPermissions Permissions
		{
			get
			{
				return permissions;
			}
		}

		public bool Inherits
		{
			get
			{
				return securityParent != null;
			}
		}

		public INamedRepositoryObject InheritFrom
		{
			get
			{
				return securityParent;
			}
		}

		public abstract int Icon { get; }

		protected SecurityContext(IObjectPermissions op, ISecurityEntity entity, IEntityPermissions perms)
		{
			objectPermissions = op;
			Entity = entity;
			permissions = perms;
		}

		protected abstract IEntityPermissions CreateOwnPermissions();

		public bool AddPermission(IPermission permission)
		{
			AssureOwnPermissions();
			return permissions.Add(permission) != null;
		}

		public bool RemovePermission(IPermission permission)
		{
			AssureOwnPermissions();
			return permissions.Remove(permission);
		}

		private void AssureOwnPermissions()
		{
            if (securityParent != null)
			{
				// The inherited entries are copied before the set is replaced below.
				IPermission[] parentPermissions = System.Linq.Enumerable.ToArray(permissions);
				IPermissions allowedPermissions = objectPermissions.AvailablePermissions;
				permissions = CreateOwnPermissions();
				foreach (IPermission parentPermission in parentPermissions)
				{
					if (allowedPermissions.Contains(parentPermission.ID))
					{
						permissions.Add(parentPermission);
					}
				}
				// Cleared so that later calls edit the object's own set and Inherits becomes
				// false.
				securityParent = null;
			}
		}
	}
}
