using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Contains read access satus information of all histories.
	/// </summary>
	public class ModelAttributeTableHistory : HistoryBase
	{
		/// <summary>
		/// Read-only snapshot of an attribute table at a stamped version.
		/// </summary>
		private Guid m_ID;
		private string m_Name;
		private Guid m_IDModel;
		private string m_Description;
		
		internal ModelAttributeTableHistory(DataObjectBase Parent) : base(Parent)
		{}
		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			// Name is cast without a DBNull check, so a null name in the row throws.
			m_Name = (string)(dr["Name"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			if (!(dr["Description"] is DBNull))
			{
				m_Description = (string)(dr["Description"]);
			}
			else
			{
				m_Description = null;
			}
		}
		
		/// <summary>
		/// History access to property ID of ModelAttributeTable.ID
		/// </summary>
		public Guid ID
		{
			get
			{
				// Values are loaded on first access.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		
		/// <summary>
		/// History access to property Name of ModelAttributeTable.ID
		/// </summary>
		public string Name
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}
		
		/// <summary>
		/// History access to property IDModel of ModelAttributeTable.ID
		/// </summary>
		public Guid IDModel
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModel;
			}
		}
		
		/// <summary>
		/// History access to property Description of ModelAttributeTable.ID
		/// </summary>
		public string Description
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}
	}
}
