using System;
using System.Collections.Generic;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>
	/// Exposes the ProjectRoles of a project as IRoles, as ReportingRolesEx does for a catalog. The
	/// indexers return null when the stored object is not an IRole.
	/// </summary>
	internal class ProjectRolesEx : ProjectRoles, IRoles
	{
		public ProjectRolesEx(DataObjectBase parent, bool readOnly)
			: base(parent, readOnly)
		{
		}

		public new IRole this[int index]
		{
			get { return base[index] as IRole; }
		}

		public new IRole this[Guid id]
		{
			get { return base[id] as IRole; }
		}

		/// <summary>Always returns true. Refreshed is raised only after the base reload finishes.</summary>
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
			return this.Values<IRole>().GetEnumerator();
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
