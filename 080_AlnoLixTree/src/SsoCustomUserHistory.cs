/*
 * Keeps one historical snapshot of an SSO custom user in private fields. RefreshMember fills the
 * fields from a DataRow. Every getter calls the inherited GetMembers while Loaded is false, so any
 * property read can start the load before the value is returned.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for SsoCustomUserHistory.
	/// </summary>
	public class SsoCustomUserHistory : HistoryBase
	{

		
		// reference structure
		private Guid m_ID;
		private Guid m_SSOType;
		private string m_Name;
		private string m_Description;
		private string m_Identifier;
		private bool m_AccountDisabled;
		private string m_Validity;
		
		// constructor
		internal SsoCustomUserHistory (DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Name and Identifier have no DBNull check and must be present in the row, or the cast
		/// throws. Description and Validity map DBNull to null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{

			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_SSOType = DWConvertion.ToGuid(dr["SSOType"]);
			m_Name = (string) dr["Name"];
			if (!(dr["Description"] is DBNull))
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			m_Identifier = (string) dr["Identifier"];
			m_AccountDisabled = DWConvertion.ToBoolean(dr["AccountDisabled"]);
			if (!(dr["Validity"] is DBNull))
			{
				m_Validity = (string) dr["Validity"];
			}
			else
			{
				m_Validity = null;
			}
		}

		#region ReferenceStructure
				
		#region properties with attributes of SsoCustomUser
		
		public Guid ID
		{
			get
			{
				// Lazy-load guard shared by all getters. Before loading, the fields hold
				// Guid.Empty, null or false, because only RefreshMember assigns them.
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		
		public Guid SSOType
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_SSOType;
			}
		}
		
		public string Name
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_Name;
			}
		}
		
		public string Description
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_Description;
			}
		}
		
		public string Identifier
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_Identifier;
			}
		}
		
		public bool AccountDisabled
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_AccountDisabled;
			}
		}
		
		public string Validity
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_Validity;
			}
		}		
		#endregion
	
		#endregion
		
	}
}
