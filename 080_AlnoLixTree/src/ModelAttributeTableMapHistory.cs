using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Contains read access satus information of all histories.
	/// </summary>
	public class ModelAttributeTableMapHistory : HistoryBase
	{
		/// <summary>
		/// Read-only snapshot of an attribute-to-table mapping at a stamped version.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDModelAttribute;
		private Guid m_IDModelAttribueTable;
		private int m_Ordinal;
		
		internal ModelAttributeTableMapHistory(DataObjectBase Parent) : base(Parent)
		{}
		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelAttribute = DWConvertion.ToGuid(dr["IDModelAttribute"]);
			m_IDModelAttribueTable = DWConvertion.ToGuid(dr["IDModelAttribueTable"]);
			// Ordinal must be convertible to Int32; a DBNull value throws.
			m_Ordinal = System.Convert.ToInt32(dr["Ordinal"]);
		}
		
		/// <summary>
		/// History access to property ID of ModelAttributeTableMap.ID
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
		/// History access to property IDModelAttribute of ModelAttributeTableMap.ID
		/// </summary>
		public Guid IDModelAttribute
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModelAttribute;
			}
		}
		
		/// <summary>
		/// History access to property IDModelAttribueTable of ModelAttributeTableMap.ID
		/// </summary>
		public Guid IDModelAttribueTable
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModelAttribueTable;
			}
		}
		
		/// <summary>
		/// History access to property Ordinal of ModelAttributeTableMap.ID
		/// </summary>
		public int Ordinal
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Ordinal;
			}
		}
	}
}
