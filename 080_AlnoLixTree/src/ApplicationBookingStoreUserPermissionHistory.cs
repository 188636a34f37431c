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
	public class ApplicationBookingStoreUserPermissionHistory: HistoryBase
	{
		#region member variables
		private System.Guid m_ID;
		private System.Guid m_IDPermission;
		private System.Guid m_IDAuthorizationObject;
		private System.Guid m_IDProjectOrModel;
		#endregion

		internal ApplicationBookingStoreUserPermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}
	
		internal override void RefreshMember(DataRow dr)
		{
			// The order of the initialization of members may be significant
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
		}

		#region Build-in properties
		
		/// <summary>
		/// Get the ID member. 
		/// </summary>
		public System.Guid ID
		{
			get
			{
				// Members are loaded on first access, so an unloaded history row costs a database
				// read the first time any of its properties is read.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
			
		}
		
		/// <summary>
		/// Get the IDPermission member. 
		/// </summary>
		public System.Guid IDPermission
		{
get	
{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDPermission;
			}
			
		}

		/// <summary>
		/// Get the IDAuthorizationObject member. 
		/// </summary>
		public System.Guid IDAuthorizationObject
		{
get	
{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDAuthorizationObject;
			}
			
		}

		/// <summary>
		/// Get the IDProjectOrModel member. 
		/// </summary>
		public System.Guid IDProjectOrModel
		{
get	
{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectOrModel;
			}
			
		}

		#endregion

	}
}
