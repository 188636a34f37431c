/*
 * Keeps one UserPermissions entry per user for the owning ObjectPermissions. Entries are built by
 * Load from stored user rows or created empty through Add.
 */
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;

namespace Torvodex.Reporting.SecurityObjectModel
{
	internal class UserObjectPermissions<T, TPermRole, TPermUser> : Dictionary<IUser, UserPermissions>, IUserObjectPermissions
		where T : DataObjectBase
		where TPermRole : DataObjectBase
		where TPermUser : DataObjectBase
	{
		private ObjectPermissions<T, TPermRole, TPermUser> parent;

		public UserObjectPermissions(ObjectPermissions<T, TPermRole, TPermUser> _parent)
		{
			parent = _parent;
		}

		public IUserPermissions this[IUser user]
		{
			get
			{
				// TryGetValue leaves the output null when the user has no entry, so a missing user
				// gives null.
				UserPermissions userPermissions;

				TryGetValue(user, out userPermissions);

				return userPermissions;
			}
		}

		public IUserPermissions Add(IUser user)
		{
			// A duplicate user is rejected by returning null rather than replacing the entry.
			if (ContainsKey(user))
			{
				return null;
			}

			var userPermissions = new UserPermissions(parent, user);
			Add(user, userPermissions);

			return userPermissions;
		}

		public new IEnumerator<IUserPermissions> GetEnumerator()
		{
			return Values.Cast<IUserPermissions>().GetEnumerator();
		}

		/// <summary>
		/// Appends to existing entries, which is why Refresh clears before calling it. For example,
		/// rows (U1, Read) and (U1, Write) give one U1 entry holding both permissions.
		/// </summary>
		internal void Load(IEnumerable<TPermUser> permissions)
		{
			UserPermissions userPermissions;

			foreach (TPermUser combination in permissions)
			{
				IUser user = parent.GetEntity(combination);

				if (!TryGetValue(user, out userPermissions))
				{
					userPermissions = new UserPermissions(parent, user);
					Add(user, userPermissions);
				}

				userPermissions.AddInternal(parent.GetPermission(combination));
			}
		}
	}
}
