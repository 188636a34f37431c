/*
 * Holds one history snapshot of a role's setting, made of the row identification, the role and the
 * setting as Guids plus the setting's text value. RefreshMember reads these columns from a data
 * row. Each getter calls the base GetMembers while Loaded is false, so the fields are filled on
 * the first read.
 */
using System;
using System.Data;

namespace AlnoLix.Tree
{
    //
    // Element description for ApplicationPlanningRoleSettingHistory
    //
    public class ApplicationPlanningRoleSettingHistory : HistoryBase
    {
        // Member variables
        private System.Guid m_ID;
        private System.Guid m_IDRole;
        private System.Guid m_IDSetting;
        private string m_Value;

        // Constructor
        internal ApplicationPlanningRoleSettingHistory(DataObjectBase Parent) : base(Parent) {}

        // Get members from DataTable
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRole"]);
            m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
            // A database NULL becomes a null string. Any other value is cast to string, which
            // throws InvalidCastException if the column holds a different type.
            if (!(dr["Value"] is DBNull))
            {m_Value = (string)dr["Value"];}
            else
            {m_Value = null;}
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

        public System.Guid IDRole
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_IDRole;
            }
        }

        public System.Guid IDSetting
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_IDSetting;
            }
        }

        public string Value
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_Value;
            }
        }
    }
}
