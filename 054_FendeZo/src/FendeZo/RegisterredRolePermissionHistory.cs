/*
 * Holds one earlier version of a repository-role-permission-to-application link as three read-only
 * GUIDs. It is created with a Root and the current data object as parent, and its members are
 * loaded on demand through the HistoryBase machinery.
 */
using System; 
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using AlnoLix.Tools; 
using System.Data;
using System.Data.SqlClient;

namespace FendeZo
{
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("883e6b38-9b52-464c-8e09-4d19e466a087"),
	Description("RegisterredRolePermissionHistory containing an old version of RegisterredRolePermission ")]
	public class RegisterredRolePermissionHistory : HistoryBase
	{
		#region Internal Variables
        
		private System.Guid m_ID;
		private System.Guid m_IDRepositoryRolePermission;
		private System.Guid m_IDRegisterredApplication;
		#endregion Internal Variables
		
		#region Internal Constructors
		internal RegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
			: base(root, Parent) { }
		#endregion

		#region DataObjectBase Implementation
		/// <summary>
		/// Raw column values go straight to DWConvertion.ToGuid without a ToString step, and the
		/// column names are written as literals that must match the history table.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
	               
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRepositoryRolePermission = DWConvertion.ToGuid(dr["IDRepositoryRolePermission"]);
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}
		#endregion DataObjectBase Implementation
	        
		#region Properties
		[Description("ID of the map"),
		DispId(110)]
		public string ID
		{
			get
			{           
				try
				{
					// Members are loaded through GetMembers on the first property read, so until
					// then every field is Guid.Empty; any load error comes back wrapped in
					// COMTreeException.
					if (!this.Loaded)
						GetMembers();
					return m_ID.ToString();
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}
		
		[DispId(120)]
		[Description("referenced id of repository role permission object")]
		public string IDRepositoryRolePermission
		{
			get
			{           
				try
				{
					// Loads on demand like ID before returning the repository role permission's ID
					// as a string.
					if (!this.Loaded)
						GetMembers();
					return m_IDRepositoryRolePermission.ToString();
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}
		
		[DispId(130)]
		[Description("ID of referenced Registerred Application object")]
		public string IDRegisterredApplication
		{
			get
			{           
				try
				{
					if (!this.Loaded)
						GetMembers();
					return m_IDRegisterredApplication.ToString();
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}
		#endregion Properties
		
	}
}
