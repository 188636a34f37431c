/*
 * Represents one stored past version of a reporting-book role-permission link, holding its ID,
 * IDFolderReport, IDModelRole and IDPermission as Guids. RefreshMember fills them from a DataRow,
 * and each getter calls GetMembers first while Loaded is false.
 */
using System;
using System.Data;
using System.Transactions;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;

namespace AlnoLix.Tree
{
    public class ReportingBookRolePermissionHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDFolderReport;
        private Guid m_IDModelRole;
        private Guid m_IDPermission;
            internal ReportingBookRolePermissionHistory(DataObjectBase Parent) :
            base(Parent)
        {
        }

        /// <summary>
        /// All four columns must be in the row, or the DataRow indexer throws an ArgumentException.
        /// Each value goes through DWConvertion.ToGuid.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
            m_IDModelRole = DWConvertion.ToGuid(dr["IDModelRole"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
        }

        /// <summary>
        /// Once Loaded is true, this and the other getters return their fields as they stand,
        /// without fetching again.
        /// </summary>
        public Guid ID
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }

        public Guid IDFolderReport
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDFolderReport;
            }
        }

        public Guid IDModelRole
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDModelRole;
            }
        }

        public Guid IDPermission
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDPermission;
            }
        }
    }
}
