using System;

namespace AlnoLix.Tree
{
	public partial class Reporting
	{
		/// <summary>The type of the report catalog (TypeID) as enum value.</summary>
		public EReportingType TypeEnum
		{
			get { return EnumMeta.Value(TypeID, default(EReportingType)); }
			set { TypeID = EnumMeta.Id(value); }
		}

		/// <summary>
		/// The role a user prefers in this report catalog; null when he has chosen none.
		/// </summary>
		public ReportingRole GetPreferredRole(AuthorizationObject user)
		{
			if (user == null)
				return null;
			ReportingPreferredRoles roles = Root().Factory.CreateReportingPreferredRoles(this, true);
			roles.Init("(" + WC_PREFIX + "IDProjectOrModel='" + Identification().ToString().ToUpper() + "') and ("
				+ WC_PREFIX + "IDAuthorizationObject='" + user.Identification().ToString().ToUpper() + "')");
			foreach (ReportingPreferredRole preferred in roles)
				return preferred.ReportingRole;
			return null;
		}

		/// <summary>
		/// Whether the session's user holds a permission on this report catalog, given to him
		/// directly or through one of the catalog's roles (as Project.GetInheritedPermission).
		/// </summary>
		public bool GetInheritedPermission(Guid PermissionID)
		{
			return Root().Data.HasModelPermission(this.Identification().ToString().ToUpper(), PermissionID.ToString().ToUpper());
		}
	}

	public partial class ReportingFolder
	{
		/// <summary>The folder type (IDReportingFolderType) as enum value.</summary>
		public EReportingFolderType ReportingFolderTypeEnum
		{
			get { return EnumMeta.Value(IDReportingFolderType, default(EReportingFolderType)); }
			set { IDReportingFolderType = EnumMeta.Id(value); }
		}
	}

	public partial class ReportingBookFolder
	{
		/// <summary>The book folder type (IDReportingBookFolderType) as enum value.</summary>
		public EReportingBookFolderType ReportingBookFolderTypeEnum
		{
			get { return EnumMeta.Value(IDReportingBookFolderType, EReportingBookFolderType.Unknown); }
			set { IDReportingBookFolderType = EnumMeta.Id(value); }
		}
	}
}
