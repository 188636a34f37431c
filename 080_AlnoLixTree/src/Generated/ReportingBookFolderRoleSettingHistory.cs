// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only history entry for a role setting, holding the ID and folder report Guids copied
	/// from a history row.
	/// </summary>
	public class ReportingBookFolderRoleSettingHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDFolderReport;

		internal ReportingBookFolderRoleSettingHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
		}

		public Guid ID
		{
			get
			{
				// Reading either property while Loaded is false calls GetMembers before the stored
				// field is returned.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDFolderReport
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDFolderReport;
			}
		}
	}
}
