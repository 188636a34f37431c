/*
 * Holds a read-only snapshot of one stored version of a custom SSO user, filled from a DataRow by
 * RefreshMember. Each public getter calls GetMembers first when Loaded is false and then returns
 * the cached field, so any property can be the first one read. Any exception raised during that
 * load or in the getter is rethrown wrapped in COMTreeException, which gives COM callers a single
 * exception type. The Guid fields are kept as Guid and turned into strings only when read.
 */
using System;
using System.Data;
using System.Xml;
using System.Security.Principal;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Reflection;
using FendeZo;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace FendeZo
{
	/// <summary>
    /// CLASS SsoCustomUserHistory
    /// </summary>
	/// 
	[Guid("066f31dd-8499-4878-8fef-2f1c11b5ee92")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	[Description("SsoCustomUserHistory containing an old version of SsoCustomUser ")]
	public class SsoCustomUserHistory : HistoryBase
	{    
		/// <summary>
		/// Kept as Guid values; the ID and SSOType getters return them in Guid string form through
		/// ToString.
		/// </summary>
		private System.Guid m_ID;
		private System.Guid m_SSOType;
		private string m_Name;
		private string m_Description;
		private string m_Identifier;
		private bool m_AccountDisabled;
		private string m_Validity;

		/// <summary>
		/// internal constructor
		/// </summary>
		/// <param name="root">the Root object containing the data</param>
		/// <param name="Parent">the parent DataObjectBase object</param>
		internal SsoCustomUserHistory(Root root, DataObjectBase Parent)
			: base(root, Parent)
		{
		}
	
	
		/// <summary>
		/// Copies one history row into the fields. Name and Identifier are cast directly, so a
		/// DBNull in either column throws InvalidCastException, while Description and Validity are
		/// checked first and become null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			
			m_SSOType = DWConvertion.ToGuid(dr["SSOType"]);
			
			m_Name = (string)dr["Name"];
			
			// The check is needed because casting DBNull.Value to string throws, and this column
			// may be empty.
			if (!(dr["Description"] is System.DBNull))
			{
			   m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			
			// No DBNull check here, unlike Description and Validity.
			m_Identifier = (string)dr["Identifier"];
			
			m_AccountDisabled = DWConvertion.ToBoolean(dr["AccountDisabled"]);
			
			// A DBNull Validity maps to null, which the Validity getter hands back unchanged.
			if (!(dr["Validity"] is System.DBNull))
			{
			   m_Validity = (string)dr["Validity"];
			}
			else
			{
				m_Validity = null;
			}
			
		}	


		/// <summary>
		/// Property ID
		/// 
		/// read only
		/// </summary>		
		
		public string ID
		{
			[Description("ID of the custom user"), DispId(100)]
			get
			{
				try
				{
					// Every getter repeats this load check, so reading any property first triggers
					// the load.
					if (!this.Loaded) { this.GetMembers(); }
					return m_ID.ToString();
				}
				catch(Exception ex)
				{
					// Any failure, including one from GetMembers, reaches the caller as a
					// COMTreeException.
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property SSOType
		/// 
		/// read only
		/// </summary>		
		
		public string SSOType
		{
			[Description("type of the custom SSO provider"), DispId(140)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_SSOType.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property Name
		/// 
		/// The unique name of the object
		/// 
		/// read only
		/// </summary>		
		
		public string Name
		{
			[Description("Unique Name of the custom user"), DispId(110)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_Name;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property Description
		/// 
		/// read only
		/// </summary>		
		
		public string Description
		{
			[Description("Description of the custom user"), DispId(120)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_Description;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property Identifier
		/// 
		/// read only
		/// </summary>		
		
		public string Identifier
		{
			[Description("String identifier delivered by the sso provider"), DispId(130)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_Identifier;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property AccountDisabled
		/// 
		/// read only
		/// </summary>		
		
		public bool AccountDisabled
		{
			[Description("If set to true, the account is disabled."), DispId(150)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_AccountDisabled;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property Validity
		/// 
		/// read only
		/// </summary>		
		
		public string Validity
		{
			[Description("Contains Xml structure defining the validity of the object, otherwise null."), DispId(160)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					// Returns the XML text stored for this version, or null when the column held
					// DBNull.
					return m_Validity;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
	} // class SsoCustomUserHistory
}
