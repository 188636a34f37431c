using System;
using System.Data;
using System.Drawing; // For Icon
using AlnoLix;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Utils;
using AlnoLix.Exceptions;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Validation;
using AlnoLix.ServerConnect;
using AlnoLix.SSOAuthentication.External;
using AlnoLix.Replication;
using Torvodex.Common.Tools;
using AlnoLix.Resource;
namespace AlnoLix.Tree
{
	/// <summary>
	/// This class has been automatically generated.
	/// </summary>
	public class AleaRegisterredRolePermissionHistory: HistoryBase
	{
		#region member variables
		private System.Guid m_ID;
		private System.Guid m_IDRolePerm;
		private System.Guid m_IDRegisterredApplication;
		#endregion

		internal AleaRegisterredRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}
	
		internal override void RefreshMember(DataRow dr)
		{
			// The order of the initialization of members may be significant
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRolePerm = DWConvertion.ToGuid(dr["IDRolePerm"]);
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}

		#region Build-in properties
		
		/// <summary>
		/// Get the ID member. 
		/// </summary>
		public System.Guid ID
		{
			get
			{
				// Members are fetched on first access; before that, the fields still hold their
				// default values.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
			
		}
		
		/// <summary>
		/// Get the IDRolePerm member. 
		/// </summary>
		public System.Guid IDRolePerm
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

		/// <summary>
		/// Get the IDRegisterredApplication member. 
		/// </summary>
		public System.Guid IDRegisterredApplication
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

	}
}
