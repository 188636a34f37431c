/*
 * Read-only snapshot of one history row for a planning preferred role, filled by RefreshMember
 * from four Guid columns. Each getter triggers GetMembers while Loaded is false, so the first
 * property read fetches the row.
 */
using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Read-only history entry of an ApplicationPlanningPreferredRole.
    /// </summary>
    public class ApplicationPlanningPreferredRoleHistory : HistoryBase
    {
        #region Variable members
        private System.Guid m_ID;
        private System.Guid m_IDProjectOrModel;
        private System.Guid m_IDAuthorizationObject;
        private System.Guid m_IDRole;
        #endregion
        #region Constructor/Finalize
        internal ApplicationPlanningPreferredRoleHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }
        #endregion
        internal override void RefreshMember(DataRow dr)
        {
            // The fields keep their Guid.Empty default until the row is read.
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
                // Because every getter carries the same check, the order of reads does not matter;
                // after the first load the fields are returned directly.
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
