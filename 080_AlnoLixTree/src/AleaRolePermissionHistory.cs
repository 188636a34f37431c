/*
 * Represents one stored past version of a role-permission link, holding its ID, IDRole and
 * IDPermission Guids. RefreshMember fills them from a DataRow, and each getter calls GetMembers
 * first while Loaded is false.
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
    public class AleaRolePermissionHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDRole;
        private Guid m_IDPermission;
            internal AleaRolePermissionHistory(DataObjectBase Parent) :
            base(Parent)
        {
        }

        /// <summary>
        /// Each named column must be in the row, or the DataRow indexer throws. DWConvertion.ToGuid
        /// turns each value into a Guid.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
        }

        /// <summary>
        /// Once Loaded is true, the getters return the fields as they stand without fetching again.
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

        public Guid IDRole
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDRole;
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
