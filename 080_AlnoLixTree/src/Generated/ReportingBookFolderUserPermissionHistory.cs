// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only history entry for a user permission, holding the ID and folder Guids copied from a
	/// history row by RefreshMember.
	/// </summary>
	public class ReportingBookFolderUserPermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReportingBookFolder;

		internal ReportingBookFolderUserPermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReportingBookFolder = DWConvertion.ToGuid(dr["IDReportingBookFolder"]);
		}

		public Guid ID
		{
			get
			{
				// Reading either property while Loaded is false calls GetMembers first, before the
				// stored field is returned.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDReportingBookFolder
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReportingBookFolder;
			}
		}
	}
}
