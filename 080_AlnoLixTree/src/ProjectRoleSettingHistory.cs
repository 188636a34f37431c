/*
 * Holds one historical snapshot of a role setting. RefreshMember copies the ID, role, setting and
 * value columns from a DataRow, and each getter calls GetMembers first when Loaded is false.
 */
using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    #region ProjectRoleSettingHistory class
    public class ProjectRoleSettingHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDRole;
        private Guid m_IDSetting;
        private string m_Value;



        #region Generated Methods
        internal ProjectRoleSettingHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }
        #endregion Generated Methods
    
        #region Member Setter
        /// <summary>
        /// ID, IDRole and IDSetting are converted without DBNull checks. A DBNull Value becomes
        /// null, which stays distinct from a stored empty string.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
            m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
            if (!(dr["Value"] is DBNull))
            {
                m_Value = (string)dr["Value"];
            }
            else
            {
                m_Value = null;
            }
        }
        #endregion Member Setter
    
        #region Accessors
        public Guid ID
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_ID;
            }
        }
        public Guid IDRole
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDRole;
            }
        }
        public Guid IDSetting
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDSetting;
            }
        }
        /// <summary>
        /// Returns the raw setting text as read, with no typed conversion; null means the cell was
        /// DBNull.
        /// </summary>
        public string Value
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_Value;
            }
        }
        #endregion Accessors

    }
    #endregion ProjectRoleSettingHistory class
}
