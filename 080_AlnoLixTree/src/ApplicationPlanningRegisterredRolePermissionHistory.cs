/*
 * Holds one history snapshot of a registered application's role-permission link, made of the row
 * identification, the role permission and the registered application as Guids. RefreshMember
 * converts the three columns of a data row with DWConvertion.ToGuid. Each getter calls the base
 * GetMembers while Loaded is false, so the values are filled on the first read.
 */
using System;
using System.Data;

namespace AlnoLix.Tree
{
    //
    // Element description for ApplicationPlanningRegisterredRolePermissionHistory
    //
    public class ApplicationPlanningRegisterredRolePermissionHistory : HistoryBase
    {
        // Member variables
        private System.Guid m_ID;
        private System.Guid m_IDRolePerm;
        private System.Guid m_IDRegisterredApplication;

        // Constructor
        internal ApplicationPlanningRegisterredRolePermissionHistory(DataObjectBase Parent) : base(Parent) {}

        // Get members from DataTable
        internal override void RefreshMember(DataRow dr)
        {
            // The column names must match the history table, because a missing column makes the
            // DataRow indexer throw.
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDRolePerm = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRolePerm"]);
            m_IDRegisterredApplication = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
        }

        // Attribute access methods
        public System.Guid ID
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_ID;
            }
        }

        public System.Guid IDRolePerm
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_IDRolePerm;
            }
        }

        public System.Guid IDRegisterredApplication
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_IDRegisterredApplication;
            }
        }
    }
}
