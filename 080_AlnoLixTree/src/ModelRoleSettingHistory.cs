/*
 * Read-only historical snapshot of a model role setting. RefreshMember copies the ID, IDRole,
 * IDSetting and Value columns of a row into fields. Each getter calls GetMembers first while
 * Loaded is false, then returns its field.
 */
using System;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ModelRoleSettingHistory : HistoryBase
    {

        internal ModelRoleSettingHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }

        private System.Guid m_ID;
        private System.Guid m_IDRole;
        private System.Guid m_IDSetting;
        private string m_Value;

        #region RefreshMember

        /// <summary>
        /// Only Value is checked for DBNull and becomes null; the three Guid columns are converted
        /// without a check, so the row must hold them.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRole"]);
            m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
            if (dr["Value"] is DBNull == false)
            {
                m_Value = (string)dr["Value"];
            }
            else
            {
                m_Value = null;
            }
        }
        #endregion  //Refresh
        /// <summary>
        /// Like the other getters, this loads through GetMembers on first access before returning
        /// the field.
        /// </summary>
        public System.Guid ID
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_ID;
            }
        }
        public System.Guid IDRole
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_IDRole;
            }
        }
        public System.Guid IDSetting
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_IDSetting;
            }
        }
        /// <summary>
        /// Null when the stored Value column was DBNull.
        /// </summary>
        public string Value
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_Value;
            }

        }
    }
}
