/*
 * Read-only COM view of one stored version of a custom group role: three Guids filled from a data
 * row by RefreshMember and returned as strings. Each getter calls GetMembers first when Loaded is
 * false and rewraps any failure as COMTreeException.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.ComponentModel;

namespace FendeZo 
{
	/// <summary>
	/// SsoCustomGroupRoleHistory containing an old version of the SsoCustomGroupRole.
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("42178e75-3455-4d01-9f5e-a4f9c1c4ffd2")]
	[ComVisible(true)]
	[Description("SsoCustomGroupRoleHistory containing an old version of SsoCustomGroupRole ")]
	public class SsoCustomGroupRoleHistory : HistoryBase
	{
		Guid m_ID;
		Guid m_IDCombAuthObj;
		Guid m_IDRole;

		internal SsoCustomGroupRoleHistory(Root root, DataObjectBase Parent) : 
			base(root, Parent)
		{
		}
		/// <summary>
		/// The row must carry ID, IDCombAuthObj and IDRole columns; each is converted through
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
			this.m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
		}
		[DispId(100)]
		[Description("ID of the object")]
		public string ID
		{
			get 
			{ 
				try
				{
					// Until loading has run the fields hold Guid.Empty, so the Loaded check has to
					// come before the read.
					if (!base.Loaded) base.GetMembers();
					return(m_ID.ToString());
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
		}

		[Description("Referenced ID of the authentication objects")]
		[DispId(110)]
		public string IDCombAuthObj
		{
			get 
			{ 
				try
				{
					if (!Loaded) GetMembers();
					return(m_IDCombAuthObj.ToString());
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
		}

		[DispId(120)]
		[Description("Referenced ID of the role")]
		public string IDRole
		{
			get 
			{ 
				try
				{
					if (!Loaded) GetMembers();
					return(m_IDRole.ToString());
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
		}
	}
}
