using System;
using System.Data;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{
	/// <summary>
	/// ReportingUserPermissionHistory stamp obtect for class <see cref="ReportingUserPermission"/>.
	/// </summary>
	public class ReportingUserPermissionHistory : HistoryBase
	{
		/// <summary>
		/// Constructor of ReportingUserPermissionHistory.
		/// </summary>
		/// <param name="Parent">Parent object for Stamp.</param>
		internal ReportingUserPermissionHistory(DataObjectBase Parent): base(Parent)
		{
		}
		/// <summary>
		/// Refresh member from source.
		/// </summary>
		/// <param name="dr">Source object.</param>
		internal override void RefreshMember(DataRow dr)
		{
			// Each column is read without a DBNull check, so every stamp row must carry all four
			// values or the conversion decides what a null becomes.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
		}
		/// <summary>
		/// These fields stay at Guid.Empty until the first property read triggers GetMembers and
		/// RefreshMember fills them from the stamp row.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDPermission;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDProjectOrModel;
		/// <summary>
		/// the stamped value of ID property.
		/// </summary>
		public Guid ID {get {if (!Loaded)GetMembers(); return m_ID;}}
		/// <summary>
		/// the stamped value of IDPermission property.
		/// </summary>
		public Guid IDPermission {get {if (!Loaded)GetMembers(); return m_IDPermission;}}
		/// <summary>
		/// the stamped value of IDAuthorizationObject property.
		/// </summary>
		public Guid IDAuthorizationObject {get {if (!Loaded)GetMembers(); return m_IDAuthorizationObject;}}
		/// <summary>
		/// the stamped value of IDProjectOrModel property.
		/// </summary>
		public Guid IDProjectOrModel {get {if (!Loaded)GetMembers(); return m_IDProjectOrModel;}}
		
	}
}
