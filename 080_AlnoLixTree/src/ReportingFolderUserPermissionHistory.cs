namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using AlnoLix.Tools;
	using global::AlnoLix.ServerAPI.Database;

	/// <summary>
	/// Represents historical data of an instance of class [ObjectType]
	/// </summary>
	public class ReportingFolderUserPermissionHistory : HistoryBase
	{
		#region MemberDeclarations
		private Guid m_ID;

		private Guid m_IDFolderReport;

		private Guid m_IDAuthorizationObject;

		private Guid m_IDPermission;
		#endregion

		/// <summary>
		/// Initializes a new instance of the [ObjectType] class.
		/// </summary>
		/// <param name="Parent">objects that insert into this collection</param>
		internal ReportingFolderUserPermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Overrides RefreshMember of the HistoryBase class
		/// </summary>
		/// <param name="dr">a datarow belongs to current object`s historical data</param>
		internal override void RefreshMember(DataRow dr)
		{
			#region RefreshCode
			// Each column is converted on its own, so a row missing any of the four columns fails
			// the whole refresh before the remaining fields are set.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
			#endregion
		}

		#region PropertyMethods
		/// <summary>
		/// Read only property. ID.
		/// </summary>
		public Guid ID
		{
			get
			{
				// The first read of any property triggers GetMembers, which fills all four fields
				// at once; later reads return the cached values until Loaded is reset.
				if (!Loaded)
				{
					GetMembers();
				}
				return this.m_ID;
			}
		}

		/// <summary>
		/// Read only property. IDFolderReport.
		/// </summary>
		public Guid IDFolderReport
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return this.m_IDFolderReport;
			}
		}

		/// <summary>
		/// Read only property. IDAuthorizationObject.
		/// </summary>
		public Guid IDAuthorizationObject
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return this.m_IDAuthorizationObject;
			}
		}

		/// <summary>
		/// Read only property. IDPermission.
		/// </summary>
		public Guid IDPermission
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return this.m_IDPermission;
			}
		}

		#endregion

	} // end of ReportingFolderUserPermissionHistory

} // end of root namespace
