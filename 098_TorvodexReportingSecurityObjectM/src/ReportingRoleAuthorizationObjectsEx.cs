/*
 * Exposes a collection of reporting role link objects as an IRoles of the reporting roles they
 * reference. Indexers and enumeration unwrap each link to its ReportingRole.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.Tree;

namespace Torvodex.Reporting.SecurityObjectModel
{
	internal class ReportingRoleAuthorizationObjectsEx : ReportingRoleAuthorizationObjects, IRoles
	{
		public ReportingRoleAuthorizationObjectsEx(DataObjectBase parent, bool readOnly)
			: base(parent, readOnly)
		{
		}

		/// <summary>
		/// Null when no link exists at the index. Because it is declared with new, this indexer
		/// applies only through this type, and references of the base type still return links.
		/// </summary>
		public new IRole this[int index]
		{
			get
			{
				ReportingRoleAuthorizationObject authorizationObject = base[index];
				return authorizationObject == null ? null : authorizationObject.ReportingRole as IRole;
			}
		}

		public new IRole this[Guid id]
		{
			get
			{
				ReportingRoleAuthorizationObject authorizationObject = base[id];
				return authorizationObject == null ? null : authorizationObject.ReportingRole as IRole;
			}
		}

		/// <summary>
		/// Raises Refreshed after the base Refresh(true) and always reports success.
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
            return Dictionary.Values.Cast<ReportingRoleAuthorizationObject>().Select(auth => auth.ReportingRole as IRole).GetEnumerator();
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
