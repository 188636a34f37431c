/*
 * Exposes one stored earlier version of a manual-user-to-manual-group link, holding its own ID and
 * the IDs of the user and the group. RefreshMember copies the three GUID columns from a history
 * row. Each getter first calls the base GetMembers when Loaded is false, so the row is fetched on
 * first access, then returns the GUID as text. Failures are rethrown as COMTreeException.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;


namespace FendeZo
{
	/// <summary>SsoManualUserManualGroupHistory containing an old version of SsoManualUserManualGroup 
	/// </summary>
    ///
	[Guid("a3e143c3-8ce8-4e24-bd84-13f37a76edd8")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("SsoManualUserManualGroupHistory containing an old version of SsoManualUserManualGroup ")]
	public class SsoManualUserManualGroupHistory : HistoryBase
	{
		System.Guid m_ID;
		System.Guid m_IDManualUser;
		System.Guid m_IDManualGroup;

		
		internal SsoManualUserManualGroupHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

				
		
		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// The cells are passed to DWConvertion.ToGuid directly, not through ToString() as in
			// the live data objects.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDManualUser = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDManualUser"]);
			m_IDManualGroup = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDManualGroup"]);
		}
		
		
		/// <summary>ID of the object
		/// </summary>
        ///
		[DispId(100)]
		[Description("ID of the object")]
		public string ID
		{
			get 
			{
				try
				{
					// Loads the history row on first access; without it the field would still hold
					// Guid.Empty and the getter would return the all-zero GUID text.
					if (!this.Loaded)
						GetMembers();
					return m_ID.ToString();
				}
				catch(System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		
		/// <summary>Referenced ID of the manual user
		/// </summary>
        ///
		[DispId(110)]
		[Description("Referenced ID of the manual user")]
		public string IDManualUser
		{
			get 
			{
				try
				{
					if (!this.Loaded)
						GetMembers();
					return m_IDManualUser.ToString();
				}
				catch(System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		
		/// <summary>Referenced ID of the manual group
		/// </summary>
        ///
		[DispId(120)]
		[Description("Referenced ID of the manual group")]
		public string IDManualGroup
		{
			get 
			{
				try
				{
					if (!this.Loaded)
						GetMembers();
					return m_IDManualGroup.ToString();
				}
				catch(System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

	}
}
