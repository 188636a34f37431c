/*
 * Holds one historical value of a setting, copied from a DataRow by RefreshMember and exposed
 * through get-only properties. Each property calls GetMembers when Loaded is false, so reading a
 * property can trigger the load.
 */
using System;
using AlnoLix.Tools.SSO;

namespace AlnoLix.Tree
{
    public class SettingValueHistory : HistoryBase
    {
        #region Member Variables
        private Guid m_ID;
        private Guid m_IDSetting;
        private string m_Value;
        #endregion

        internal SettingValueHistory(DataObjectBase Parent) : base(Parent) { }

        internal override void RefreshMember(System.Data.DataRow dr)
        {
            this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            this.m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
            // Value is the only column checked for DBNull, and a database null becomes a null
            // string. ID and IDSetting are passed straight to ToGuid.
            if (!(dr["Value"] is System.DBNull))
                this.m_Value = (String)dr["Value"];
            else
                this.m_Value = null;
        }

        #region Public Properties(Say the properties are Get ONLY....)
        public Guid ID
        {
            get
            {
                if (!this.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ID;
            }
        }
        public Guid IDSetting
        {
            get
            {
                if (!this.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDSetting;
            }
        }
        public string Value
        {
            get
            {
                if (!this.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Value;
            }
        }
        #endregion
    }
}
