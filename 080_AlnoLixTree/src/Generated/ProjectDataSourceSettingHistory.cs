// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ProjectDataSourceSettingHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProjectDataSource;

		internal ProjectDataSourceSettingHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Fills both fields from one history row, looked up by column name.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectDataSource = DWConvertion.ToGuid(dr["IDProjectDataSource"]);
		}

		/// <summary>
		/// Both getters call GetMembers() while Loaded is false and read the field only afterwards,
		/// so the first read may be the one that loads.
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

		public Guid IDProjectDataSource
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectDataSource;
			}
		}
	}
}
