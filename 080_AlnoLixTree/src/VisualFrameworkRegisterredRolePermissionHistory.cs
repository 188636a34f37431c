/*
 * Holds one historical snapshot of a record pairing a role permission id with a registered
 * application id. RefreshMember converts the ID, IDRolePerm and IDRegisterredApplication columns
 * through DWConvertion.ToGuid. Each getter calls GetMembers first while Loaded is false, so the
 * values are filled on first read.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Resource;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for VisualFrameworkRegisterredRolePermissionHistory.
	/// </summary>
	public class VisualFrameworkRegisterredRolePermissionHistory: HistoryBase
	{
		#region ctor and Init

		internal VisualFrameworkRegisterredRolePermissionHistory(DataObjectBase Parent):base(Parent)
		{
		}


		#endregion

		#region Properties

		internal override  void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRolePerm = DWConvertion.ToGuid(dr["IDRolePerm"]);
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}

		#region Members
		
		private Guid m_ID;
		
		private Guid m_IDRolePerm;
		
		private Guid m_IDRegisterredApplication;
		


		#endregion

		#region Properties





		/// <summary>
		/// Every getter checks Loaded, so reading any property first triggers GetMembers and then
		/// returns the field.
		/// </summary>
		public  System.Guid ID
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_ID;
			}
		}

		public  System.Guid IDRolePerm
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_IDRolePerm;
			}
		}

		public  System.Guid IDRegisterredApplication
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_IDRegisterredApplication;
			}
		}
		

		#endregion

		#endregion
	}
}
