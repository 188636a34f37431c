/*
 * Represents one historical snapshot of an SSO property definition. RefreshMember reads a DataRow
 * into private fields, and each getter calls the inherited GetMembers while Loaded is false before
 * returning its field.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for SsoPropertyDefinitionHistory.
	/// </summary>
	public class SsoPropertyDefinitionHistory : HistoryBase
	{

		
		// reference structure
		private Guid m_ID;
		private string m_Name;
		private string m_Description;
		private Guid m_IDSsoPropertyDefinitionSet;
		private Guid m_IDSsoPropertyDataType;
		
		// constructor
		internal SsoPropertyDefinitionHistory (DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Only Description may be DBNull, in which case it becomes null. Name is cast directly and
		/// must be present, and both Guid columns go through DWConvertion.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{

			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (string) dr["Name"];
			if (!(dr["Description"] is DBNull))
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			m_IDSsoPropertyDefinitionSet = DWConvertion.ToGuid(dr["IDSsoPropertyDefinitionSet"]);
			m_IDSsoPropertyDataType = DWConvertion.ToGuid(dr["IDSsoPropertyDataType"]);
		}

		#region ReferenceStructure
				
		#region properties with attributes of SsoPropertyDefinition
		
		public Guid ID
		{
			get
			{
				// This lazy-load guard recurs in every getter. The fields are set only by
				// RefreshMember.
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
		
		public Guid IDSsoPropertyDefinitionSet
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_IDSsoPropertyDefinitionSet;
			}
		}
		
		public Guid IDSsoPropertyDataType
		{
			get
			{
				if ( Loaded == false )
				{
					GetMembers();
				}
				return m_IDSsoPropertyDataType;
			}
		}		
		#endregion
	
		#endregion
		
	}
}
