/*
 * Holds one history row that links a repository role to a permission. RefreshMember copies the
 * three Guid columns from a DataRow into fields, and each property calls GetMembers first whenever
 * the object is not yet Loaded.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    public class RepositoryRolePermissionHistory : HistoryBase
    {
       #region Members

           private System.Guid	m_ID;
           private System.Guid	m_IDRepositoryRole;
           private System.Guid	m_IDPermission;	

       #endregion

        #region constructor
        internal RepositoryRolePermissionHistory(DataObjectBase Parent)
            : base(Parent)
         {}
        #endregion

        #region Initiator
        /// <summary>
        /// Each column is converted with DWConvertion.ToGuid. The row must contain all three column
        /// names, or the DataRow indexer throws before any later field is set.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRepositoryRole = DWConvertion.ToGuid(dr["IDRepositoryRole"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);

            }
        #endregion

        #region Properties
        public System.Guid ID{get{if (!Loaded) GetMembers(); return m_ID;}}
        public System.Guid IDRepositoryRole{get{if (!Loaded) GetMembers(); return m_IDRepositoryRole;}}
        public System.Guid IDPermission{get{if (!Loaded) GetMembers(); return m_IDPermission;}}
        #endregion



    }
}
