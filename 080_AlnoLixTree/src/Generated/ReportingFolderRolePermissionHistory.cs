// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Keeps the ID and IDReportingFolder of one history row; each getter calls GetMembers first
	/// whenever Loaded is false, then returns the stored field.
	/// </summary>
	public class ReportingFolderRolePermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReportingFolder;

		internal ReportingFolderRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Reads both columns by literal name, so a row missing either column makes the DataRow
		/// indexer throw.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReportingFolder = DWConvertion.ToGuid(dr["IDReportingFolder"]);
		}

		public Guid ID
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDReportingFolder
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReportingFolder;
			}
		}
	}
}
