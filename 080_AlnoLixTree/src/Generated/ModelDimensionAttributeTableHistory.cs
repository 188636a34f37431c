// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ModelDimensionAttributeTableHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDModelDimension;
		private Guid m_IDModelAttributeTable;
		private int m_Ordinal;

		internal ModelDimensionAttributeTableHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Copies the ID, IDModelDimension, IDModelAttributeTable and Ordinal columns from the row
		/// into the fields that the getters return. A DBNull Ordinal becomes 0, so a missing
		/// ordinal reads the same as a stored 0. The Guid columns are passed to DWConvertion.ToGuid
		/// with no DBNull check here. If the row lacks any of these column names, the DataRow
		/// indexer throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelDimension = DWConvertion.ToGuid(dr["IDModelDimension"]);
			m_IDModelAttributeTable = DWConvertion.ToGuid(dr["IDModelAttributeTable"]);
			m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
		}

		/// <summary>
		/// Each getter calls GetMembers while Loaded is false and then returns the field that
		/// RefreshMember set; none of these values can be changed from outside.
		/// </summary>
		public Guid ID
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDModelDimension
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelDimension;
			}
		}

		public Guid IDModelAttributeTable
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelAttributeTable;
			}
		}

		public int Ordinal
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Ordinal;
			}
		}
	}
}
