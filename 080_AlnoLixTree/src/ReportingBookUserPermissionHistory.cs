/*
 * Holds one history row of a user permission on a reporting folder: its ID, the folder, the
 * authorization object and the permission. The getters load the row on first access through
 * GetMembers.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;
using AlnoLix.ServerAPI.PropertyModel;
using AlnoLix.Tools.ErrorManagement;


namespace AlnoLix.Tree
{
	public class ReportingBookUserPermissionHistory: HistoryBase
	{

		private System.Guid m_ID;
		private System.Guid m_IDFolderReport;
		private System.Guid m_IDAuthorizationObject;
		private System.Guid m_IDPermission;

		internal ReportingBookUserPermissionHistory( DataObjectBase Parent ) :
			base( Parent )
		{
		}

		/// <summary>
		/// All four columns are converted to Guids with no DBNull check, so here every column is
		/// expected to hold a value.
		/// </summary>
		internal override void RefreshMember( DataRow dr )
		{
			m_ID = DWConvertion.ToGuid( dr["ID"] );
			m_IDFolderReport = DWConvertion.ToGuid( dr["IDFolderReport"] );
			m_IDAuthorizationObject = DWConvertion.ToGuid( dr["IDAuthorizationObject"] );
			m_IDPermission = DWConvertion.ToGuid( dr["IDPermission"] );
		}
		/// <summary>
		/// A row that is already loaded is read without further database access.
		/// </summary>
		public  System.Guid ID
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		public  System.Guid IDFolderReport
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDFolderReport;
			}
		}
		public  System.Guid IDAuthorizationObject
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDAuthorizationObject;
			}
		}
		public  System.Guid IDPermission
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDPermission;
			}
		}
	}
}
