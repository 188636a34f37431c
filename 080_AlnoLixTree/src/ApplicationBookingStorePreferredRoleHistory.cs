/*
 * Read-only snapshot of one history row for a booking store preferred role. RefreshMember copies
 * four Guid columns from a DataRow, and each getter first calls GetMembers when Loaded is false,
 * so the row is fetched on the first read.
 */
using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Read-only history entry of an ApplicationBookingStorePreferredRole.
    /// </summary>
    public class ApplicationBookingStorePreferredRoleHistory : HistoryBase
    {
        #region Variable members
        private System.Guid m_ID;
        private System.Guid m_IDProjectOrModel;
        private System.Guid m_IDAuthorizationObject;
        private System.Guid m_IDRole;
        #endregion
        #region Constructor/Finalize
        internal ApplicationBookingStorePreferredRoleHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }
        #endregion
        internal override void RefreshMember(DataRow dr)
        {
            // Until the row is read, the fields hold Guid.Empty, the default for Guid fields.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
            m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
        }
        #region Getter Properties
        public System.Guid ID
        {
            get
            {
                // Every getter repeats this check, so whichever property is read first triggers
                // the load, and the others then use the already filled fields.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
        public System.Guid IDProjectOrModel
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDProjectOrModel;
            }
        }
        public System.Guid IDAuthorizationObject
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDAuthorizationObject;
            }
        }
        public System.Guid IDRole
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
        #endregion
    }
}
