/*
 * Maps each role to its RolePermissions entry for one ObjectPermissions owner. Entries come from
 * Load, using stored rows, or from Add, for a role with no rows yet.
 */
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;

namespace Torvodex.Reporting.SecurityObjectModel
{
	internal class RoleObjectPermissions<T, TPermRole, TPermUser> : Dictionary<IRole, RolePermissions>, IRoleObjectPermissions
		where T : DataObjectBase
		where TPermRole : DataObjectBase
		where TPermUser : DataObjectBase
	{
		private ObjectPermissions<T, TPermRole, TPermUser> parent;

		public RoleObjectPermissions(ObjectPermissions<T, TPermRole, TPermUser> _parent)
		{
			parent = _parent;
		}

		public IRolePermissions this[IRole role]
		{
			get
			{
				// Yields null for a role without an entry instead of throwing like the dictionary
				// indexer.
				RolePermissions rolePermissions;

				TryGetValue(role, out rolePermissions);

				return rolePermissions;
			}
		}

		public IRolePermissions Add(IRole role)
		{
			// A role already present returns null, leaving its entry untouched.
			if (ContainsKey(role))
			{
				return null;
			}

			var rolePermissions = new RolePermissions(parent, role);
			Add(role, rolePermissions);

			return rolePermissions;
		}

		public new IEnumerator<IRolePermissions> GetEnumerator()
		{
			return Values.Cast<IRolePermissions>().GetEnumerator();
		}

		/// <summary>
		/// Groups rows by role and does not clear first. For example, rows (R1, Read), (R1, Write)
		/// and (R2, Read) produce two entries, with R1 holding Read and Write.
		/// </summary>
		internal void Load(IEnumerable<TPermRole> permissions)
		{
			RolePermissions rolePermissions;

			foreach (TPermRole combination in permissions)
			{
				IRole role = parent.GetEntity(combination);

				if (!TryGetValue(role, out rolePermissions))
				{
					rolePermissions = new RolePermissions(parent, role);
					Add(role, rolePermissions);
				}

				rolePermissions.AddInternal(parent.GetPermission(combination));
			}
		}
	}
}
