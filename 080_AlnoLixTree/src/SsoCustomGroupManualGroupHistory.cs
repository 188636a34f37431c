/*
 * Holds one history row linking a custom group to a manual group. RefreshMember fills three Guid
 * fields from a DataRow, and each property calls GetMembers first while the object is not Loaded.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    public class SsoCustomGroupManualGroupHistory : HistoryBase
    {
       #region Members

           private System.Guid	m_ID;
           private System.Guid	m_IDCustomGroup;
           private System.Guid	m_IDManualGroup;

       #endregion

        #region constructor
        internal SsoCustomGroupManualGroupHistory(DataObjectBase Parent)
            : base(Parent)
         {}
        #endregion

        #region Initiator
        /// <summary>
        /// All three columns go through DWConvertion.ToGuid. The row must have each named column,
        /// or the indexer throws and the fields after it stay unset.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDCustomGroup = DWConvertion.ToGuid(dr["IDCustomGroup"]);
            m_IDManualGroup = DWConvertion.ToGuid(dr["IDManualGroup"]);

            }
        #endregion

        #region Properties
        public System.Guid ID{get{if (!Loaded) GetMembers(); return m_ID;}}
        public System.Guid IDCustomGroup{get{if (!Loaded) GetMembers(); return m_IDCustomGroup;}}
        public System.Guid IDManualGroup{get{if (!Loaded) GetMembers(); return m_IDManualGroup;}}
        #endregion



    }
}
