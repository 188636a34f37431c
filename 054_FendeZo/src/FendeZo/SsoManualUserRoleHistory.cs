/*
 * Holds one past version of a manual-user role link as three GUIDs: its own ID, the
 * authentication-object ID and the role ID. RefreshMember fills the fields from a DataRow. Each
 * public getter first calls GetMembers while Loaded is false, so the data loads on first read. The
 * getter then returns the GUID as a string and wraps any exception in COMTreeException.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;


namespace FendeZo
{
   /// <summary>
    /// SsoManualUserRoleHistory containing an old version of SsoManualUserRole 
    /// </summary>
	[Guid("b9341149-1ca5-4f88-b05e-07b5913c5636"), ClassInterface(ClassInterfaceType.AutoDual), Description("SsoManualUserRoleHistory containing an old version of SsoManualUserRole ")]
    [ComVisible(true)]
    public class SsoManualUserRoleHistory : HistoryBase {		
		/// <summary>
		/// The fields stay Guid.Empty until RefreshMember runs.
		/// </summary>
		Guid m_ID = Guid.Empty;
		Guid m_IDCombAuthObj = Guid.Empty;
		Guid m_IDRole = Guid.Empty;
		
		internal SsoManualUserRoleHistory(Root root, DataObjectBase Parent) : base(root, Parent) {
		}
		
		#region Member control

		internal override void RefreshMember(DataRow dr) {
			// The raw column values go straight to DWConvertion.ToGuid, with no ToString step
			// beforehand.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			}
		#endregion //Member control			
		
		#region Public members
		/// <summary>
		/// ID of the object
		/// </summary> 		
		[DispId(100)
		, Description("ID of the object")
		] 
		 public string ID {
			get {
				try { 
					// Loading happens only on the first read; later reads return the stored
					// fields.
					if (!Loaded) { GetMembers(); }
					return m_ID.ToString();
				}  catch (Exception ex) { throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// Referenced ID of the authentication objects
		/// </summary> 		
		[DispId(110)
		, Description("Referenced ID of the authentication objects")
		] 
		 public string IDCombAuthObj {
			get {
				try { 
					if (!Loaded) { GetMembers(); }
					return m_IDCombAuthObj.ToString();
				}  catch (Exception ex) { throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// Referenced ID of the role
		/// </summary> 		
		[DispId(120)
		, Description("Referenced ID of the role")
		] 
		 public string IDRole {
			get {
				try { 
					if (!Loaded) { GetMembers(); }
					return m_IDRole.ToString();
				}  catch (Exception ex) { throw new COMTreeException(ex);}
			}
		}
		#endregion		
	}
}
