using System;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// *** Auto generated history class. Do not edit. ***
    /// </summary>
    public class VisualFrameworkRolePermissionHistory : HistoryBase
    {
        internal VisualFrameworkRolePermissionHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        private Guid m_ID;
        private Guid m_IDRole;
        private Guid m_IDPermission;

        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
        }
        public Guid ID
        {
            get {
                if (!Loaded) GetMembers();
                return m_ID;
            }
        }
        public Guid IDRole
        {
            get {
                if (!Loaded) GetMembers();
                return m_IDRole;
            }
        }
        public Guid IDPermission
        {
            get {
                if (!Loaded) GetMembers();
                return m_IDPermission;
            }
        }
    }
}
