/*
 * Holds one read-only past version of an AuthorizationObjectRepositoryRole row: its own ID and the
 * repository role and authorization object it linked. Each property getter first calls GetMembers
 * if Loaded is false, then returns the stored Guid as a string. RefreshMember fills the fields
 * from a DataRow, and any error in a getter is rethrown as a COMTreeException.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;

namespace FendeZo {
	/// <summary>
	/// AuthorizationObjectRepositoryRoleHistory containing an old version of AuthorizationObjectRepositoryRole 
	/// </summary>
	[Description("AuthorizationObjectRepositoryRoleHistory containing an old version of AuthorizationObjectRepositoryRole ")]
    [ComVisible(true)]
    [Guid("37d0c416-73b2-477f-83c4-802f8da3e4d1"), ClassInterface(ClassInterfaceType.AutoDual)]
	public class AuthorizationObjectRepositoryRoleHistory : HistoryBase
	{
        private Guid m_ID;
        private Guid m_IDRepositoryRole;
        private Guid m_IDAuthorizationObject;

		
		#region construction
		internal AuthorizationObjectRepositoryRoleHistory( Root root, DataObjectBase Parent )
			: base(root, Parent)
		{
		}
		#endregion

	    internal override void RefreshMember(System.Data.DataRow dr)
	    {
	        // Columns are read by literal name, and the raw field value is handed to
	        // DWConvertion.ToGuid without a ToString call.
	        m_ID = DWConvertion.ToGuid(dr["ID"]);
	        m_IDRepositoryRole = DWConvertion.ToGuid(dr["IDRepositoryRole"]);
	        m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
	    }

	    #region properties

		[DispId(100)]
        [Description("ID of the object")]
        public string ID
		{
			get{
				try
				{
					// Members are loaded on the first read; without this, the getter would return
					// the empty Guid string.
					if(!this.Loaded)
						this.GetMembers();
                    return m_ID.ToString();
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}

        [Description("Referenced ID of the repository role")]
		[DispId(110)]
		public string IDRepositoryRole
		{
			get
			{
				try
				{
					if(!this.Loaded)
						this.GetMembers();
					// Same load-then-read pattern as ID.
					return m_IDRepositoryRole.ToString();
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}

        [Description("Referenced ID of the authorization object")]
		[DispId(120)]
		public string IDAuthorizationObject
		{
			get
			{
				try
				{
					if(!this.Loaded)
						this.GetMembers();
					// Same load-then-read pattern as ID.
					return m_IDAuthorizationObject.ToString();
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}

		#endregion
	}
}
