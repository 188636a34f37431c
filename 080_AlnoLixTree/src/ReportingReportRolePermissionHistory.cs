/*
 * Holds one history row of a report role permission as four Guid values, which RefreshMember reads
 * from a DataRow. Each getter calls GetMembers first whenever Loaded is false, so the row is
 * fetched when a value is first read.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;


namespace AlnoLix.Tree
{
	public class ReportingReportRolePermissionHistory : HistoryBase
	{
        private Guid m_ID;
        private Guid m_IDFolderReport;
        private Guid m_IDModelRole;
        private Guid m_IDPermission;


		internal ReportingReportRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Each raw column value is passed straight to DWConvertion.ToGuid. The row must hold the
		/// ID, IDFolderReport, IDModelRole and IDPermission columns.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
            m_IDModelRole = DWConvertion.ToGuid(dr["IDModelRole"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);

		}


		#region " GET/SET Routines "

        public Guid ID
        {
            get
            {
                if (!this.Loaded)
                {
                    this.GetMembers();
                }
                return m_ID;
            }
        }

        public Guid IDFolderReport
        {
            get
            {
                if (!this.Loaded)
                {
                    this.GetMembers();
                }
                return m_IDFolderReport;
            }
        }

        public Guid IDModelRole
        {
            get
            {
                if (!this.Loaded)
                {
                    this.GetMembers();
                }
                return m_IDModelRole;
            }
        }

        public Guid IDPermission
        {
            get
            {
                if (!this.Loaded)
                {
                    this.GetMembers();
                }
                return m_IDPermission;
            }
        }

		#endregion
	}


}
