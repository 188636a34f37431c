/*
 * A history record holding three GUID columns of a data row: ID, IDVisualFrameworkAction and
 * IDVisualFrameworkTreeNode. RefreshMember copies them from the row, and the getters return the
 * stored fields.
 */
using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    #region VisualFrameworkTreeNodeActionHistory class
    // *******************************************************
    /// <summary>
    /// Class definition.
    /// </summary>
    public class VisualFrameworkTreeNodeActionHistory : HistoryBase
    {
        #region Private members

        private System.Guid m_ID;
        private System.Guid m_IDVisualFrameworkAction;
        private System.Guid m_IDVisualFrameworkTreeNode;

        #endregion Private members

	    #region Constructor
		/// <summary>
		/// Fields keep Guid.Empty until RefreshMember runs.
		/// </summary>
		internal VisualFrameworkTreeNodeActionHistory(DataObjectBase Parent) : base( Parent )
        {
    	}
        #endregion

        #region Methods
        internal override void RefreshMember(DataRow dr)
        {
			// The row must carry all three columns; each value goes through DWConvertion.ToGuid,
			// and a missing column makes the DataRow indexer throw.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDVisualFrameworkAction = DWConvertion.ToGuid(dr["IDVisualFrameworkAction"]);
			this.m_IDVisualFrameworkTreeNode = DWConvertion.ToGuid(dr["IDVisualFrameworkTreeNode"]);
        }
        #endregion

        #region Propertes

#region ID
/// <summary>
/// Get GUID of column ID
/// </summary>
/// <returns>System.Guid</returns>
public System.Guid ID
{
    get
    {
        // Calls the inherited GetMembers first while Loaded is false; the other two getters follow
        // the same pattern.
        if (!this.Loaded) GetMembers();

        return m_ID;
    }
}
#endregion
#region IDVisualFrameworkAction
/// <summary>
/// Get GUID of column IDVisualFrameworkAction
/// </summary>
/// <returns>System.Guid</returns>
public System.Guid IDVisualFrameworkAction
{
    get
    {
        if (!this.Loaded) GetMembers();

        return m_IDVisualFrameworkAction;
    }
}
#endregion
#region IDVisualFrameworkTreeNode
/// <summary>
/// Get GUID of column IDVisualFrameworkTreeNode
/// </summary>
/// <returns>System.Guid</returns>
public System.Guid IDVisualFrameworkTreeNode
{
    get
    {
        if (!this.Loaded) GetMembers();

        return m_IDVisualFrameworkTreeNode;
    }
}
#endregion

        #endregion Propertes
    }
    #endregion VisualFrameworkTreeNodeActionHistory
}
