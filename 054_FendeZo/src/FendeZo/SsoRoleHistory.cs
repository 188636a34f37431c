/*
 * Holds one stored version of an SSO role, with its ID, name and description taken from a history
 * row by RefreshMember; each getter first calls GetMembers when the version is not yet Loaded.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;


namespace FendeZo
{
    /// <summary>
    /// SsoRoleHistory containing an old version of SsoRole 
    /// </summary>
	[Guid("272d2bef-948e-421d-bf3f-d829acc111ec"), ClassInterface(ClassInterfaceType.AutoDual), Description("SsoRoleHistory containing an old version of SsoRole ")]
    [ComVisible(true)]
    public class SsoRoleHistory : HistoryBase {		
		Guid m_ID = Guid.Empty;
		string m_Name = null;
		string m_Description = null;
		
		internal SsoRoleHistory(Root root, DataObjectBase Parent) : base(root, Parent) {
		}
		
		#region Member control

		/// <summary>
		/// Name is cast straight to string, so a DBNull name throws, while a DBNull description
		/// becomes null.
		/// </summary>
		internal override void RefreshMember(DataRow dr) {
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (string)dr["Name"];
			if (dr["Description"] is DBNull) m_Description = null; else m_Description = (string)dr["Description"];
			}
		#endregion //Member control			
		
		#region Public members
		/// <summary>
		/// ID of the role
		/// </summary> 		
		[DispId(100), Description("ID of the role")]
		 public string ID {
			get {
				try { 
					// Loading on first read means any getter can reach storage; a load failure
					// reaches the caller wrapped in COMTreeException.
					if (!Loaded) { GetMembers(); }
					return m_ID.ToString();
				}  catch (Exception ex) { throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// Name of the SSO role
		/// </summary> 		
		[DispId(110), Description("Name of the SSO role")]
		 public string Name {
			get {
				try { 
					if (!Loaded) { GetMembers(); }
					return m_Name;
				}  catch (Exception ex) { throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// Description of the SSO role
		/// </summary> 		
		[DispId(120), Description("Description of the SSO role")]
		 public string Description {
			get {
				try { 
					if (!Loaded) { GetMembers(); }
					return m_Description;
				}  catch (Exception ex) { throw new COMTreeException(ex);}
			}
		}
		#endregion		
	}
}
