/*
 * Wraps a stored permission as an IPermission, reading the name and description through the
 * culture-aware base methods with a null culture argument.
 */
using System;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;

namespace Torvodex.Reporting.SecurityObjectModel
{
	internal class PermissionEx : Permission, IPermission
	{
		public PermissionEx(DataCollectionBase parent, bool readOnly)
			: base(parent, readOnly)
		{
		}

		/// <summary>
		/// Only the NoRights ID is classified, and every other permission reports Unknown.
		/// </summary>
		public PermissionType Type
		{
			get
			{
				if (ID == PermissionID.ObjectPermission.NoRights)
				{
					return PermissionType.NoPermission;
				}

				return PermissionType.Unknown;
			}
		}

		public string LocalizedName
		{
			get
			{
				return NameByCulture(null);
			}
		}

		public string Description
		{
			get
			{
				return DescriptionByCulture(null);
			}
		}

		public override string ToString()
		{
			return Name;
		}

		#region IPermission Members

		Guid IPermission.ID
		{
			get { return ID; }
		}

		string IPermission.Name
		{
			get { return Name; }
		}

		#endregion
	}
}
