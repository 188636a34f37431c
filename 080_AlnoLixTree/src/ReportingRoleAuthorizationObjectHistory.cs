using System;
using System.Data;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{
	/// <summary>
	/// ReportingRoleAuthorizationObjectHistory stamp obtect for class <see cref="ReportingRoleAuthorizationObject"/>.
	/// </summary>
	public class ReportingRoleAuthorizationObjectHistory : HistoryBase
	{
		/// <summary>
		/// Constructor of ReportingRoleAuthorizationObjectHistory.
		/// </summary>
		/// <param name="Parent">Parent object for Stamp.</param>
		internal ReportingRoleAuthorizationObjectHistory(DataObjectBase Parent): base(Parent)
		{
		}
		/// <summary>
		/// Refresh member from source.
		/// </summary>
		/// <param name="dr">Source object.</param>
		internal override void RefreshMember(DataRow dr)
		{
			// None of the three columns is checked for DBNull, so every stamp row must carry them.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
		}
		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDAuthorizationObject;
		/// <summary>
		/// the stamped value of ID property.
		/// </summary>
		public Guid ID {get {if (!Loaded)GetMembers(); return m_ID;}}
		/// <summary>
		/// the stamped value of IDRole property.
		/// </summary>
		public Guid IDRole {get {if (!Loaded)GetMembers(); return m_IDRole;}}
		/// <summary>
		/// the stamped value of IDAuthorizationObject property.
		/// </summary>
		public Guid IDAuthorizationObject {get {if (!Loaded)GetMembers(); return m_IDAuthorizationObject;}}
		
	}
}
