/*
 * Read-only historical snapshot of a model rule parameter. RefreshMember fills the four fields
 * from a row, and each getter calls GetMembers while Loaded is false before returning its field.
 */
using System;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ModelRuleParameterHistory : HistoryBase
    {

        internal ModelRuleParameterHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }

        private System.Guid m_ID;
        private System.Guid m_IDModelRule;
        private System.Guid m_IDModelSQLList;
        private int m_Ordinal;

        #region RefreshMember

        /// <summary>
        /// No column is checked for DBNull here. Ordinal goes through Convert.ToInt32, which throws
        /// InvalidCastException for DBNull, so every column must hold a value.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDModelRule = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModelRule"]);
            m_IDModelSQLList = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModelSQLList"]);
            m_Ordinal = Convert.ToInt32(dr["Ordinal"]);
        }
        #endregion  //Refresh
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
        public System.Guid IDModelRule
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_IDModelRule;
            }
        }
        public System.Guid IDModelSQLList
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_IDModelSQLList;
            }
        }
        /// <summary>
        /// Like the other getters, this loads on first read when Loaded is false.
        /// </summary>
        public int Ordinal
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_Ordinal;
            }

        }
    }
}
