/*
 * Exposes a collection of project role link objects as an IRoles of the project roles they point
 * to, so indexers and enumeration yield roles rather than links.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.Tree;

namespace Torvodex.Reporting.SecurityObjectModel
{
	internal class ProjectRoleAuthorizationObjectsEx : ProjectRoleAuthorizationObjects, IRoles
	{
		public ProjectRoleAuthorizationObjectsEx(DataObjectBase parent, bool readOnly)
			: base(parent, readOnly)
		{
		}

		/// <summary>
		/// Returns null when the base lookup finds no link object. Because it is declared with new,
		/// code holding the base collection type still gets links from the base indexers.
		/// </summary>
		public new IRole this[int index]
		{
			get
			{
				ProjectRoleAuthorizationObject authorizationObject = base[index];
				return authorizationObject == null ? null : authorizationObject.ProjectRole as IRole;
			}
		}

		public new IRole this[Guid id]
		{
			get
			{
				ProjectRoleAuthorizationObject authorizationObject = base[id];
				return authorizationObject == null ? null : authorizationObject.ProjectRole as IRole;
			}
		}

		/// <summary>
		/// Always returns true. Refreshed fires after the base reload.
		/// </summary>
		public bool Refresh()
		{
			Refresh(true);

			if (Refreshed != null)
			{
				Refreshed(this, EventArgs.Empty);
			}

			return true;
		}

        public new IEnumerator<IRole> GetEnumerator()
        {
            return Dictionary.Values.Cast<ProjectRoleAuthorizationObject>().Select(auth => auth.ProjectRole as IRole).GetEnumerator();
        }

		#region IRoles Members

		public event EventHandler<EventArgs> Refreshed;

		int IRoles.Count
		{
			get { return base.Count; }
		}

		#endregion
	}
}
