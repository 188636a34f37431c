/*
 * Stores one historical snapshot of an SSO manual group. RefreshMember copies a DataRow into
 * private fields, mapping missing optional values to null or Guid.Empty. Each getter calls the
 * inherited GetMembers while Loaded is false and then returns its field.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for SsoManualGroupHistory.
	/// </summary>
	public class SsoManualGroupHistory : HistoryBase
	{

		
		// reference structure
		private Guid m_ID;
		private string m_Name;
		private string m_Description;
		private Guid m_IDParentManualGroup;
		private bool m_AccountDisabled;
		private string m_Validity;
		
		// constructor
		internal SsoManualGroupHistory (DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{

			m_ID = DWConvertion.ToGuid(dr["ID"]);
			// Name is cast directly, so the row must hold a value there, or InvalidCastException
			// is thrown.
			m_Name = (string) dr["Name"];
			if (!(dr["Description"] is DBNull))
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			// A group without a parent reads as Guid.Empty here. Callers test IDParentManualGroup
			// against Guid.Empty, not null.
			if (!(dr["IDParentManualGroup"] is DBNull))
			{
				m_IDParentManualGroup = DWConvertion.ToGuid(dr["IDParentManualGroup"]);
			}
			else
			{
				m_IDParentManualGroup = Guid.Empty;
			}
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
				
		#region properties with attributes of SsoManualGroup
		
		public Guid ID
		{
			get
			{
				// Every getter repeats this guard. The fields stay at defaults until RefreshMember
				// has run.
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_ID;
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
		
		public Guid IDParentManualGroup
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_IDParentManualGroup;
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
