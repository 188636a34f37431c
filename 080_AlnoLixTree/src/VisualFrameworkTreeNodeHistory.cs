/*
 * Holds one history record of a visual framework tree node as read-only values. RefreshMember
 * copies a DataRow into the fields. Nullable Guid columns become Guid.Empty, a null ChildOrder is
 * marked through SetNull, and a null Query becomes null. Every getter calls GetMembers when Loaded
 * is false, so the row is loaded on first read.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.SharedServer;

namespace AlnoLix.Tree
{
    public class VisualFrameworkTreeNodeHistory : HistoryBase
    {
        private System.Guid m_ID;
        private System.Guid m_IDVisualFramework;
        /// <summary>
        /// ChildOrder is a DoubleValue so that a database null can be kept apart from a real
        /// number. It starts at DoubleValue.DefaultValue.
        /// </summary>
        private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);
        private System.Guid m_IDParentTreeNode;
        private System.Guid m_IDProjectSharedString;
        private System.Guid m_IDVisualFrameworkMenu;
        private String m_Query;
        private System.Guid m_IDSharedMediaIconExpanded;
        private System.Guid m_IDSharedMediaIconCollapsed;
        private Int32 m_Identifier;

        internal VisualFrameworkTreeNodeHistory(DataObjectBase Parent) : base(Parent) { }

        internal override void RefreshMember(DataRow dr)
        {
            // ID, IDVisualFramework and Identifier are read without a DBNull check.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDVisualFramework = DWConvertion.ToGuid(dr["IDVisualFramework"]);
            // ChildOrder keeps the same DoubleValue instance; it is updated in place through Value
            // or SetNull.
            if (!(dr["ChildOrder"] is DBNull))
                m_ChildOrder.Value = Convert.ToDouble(dr["ChildOrder"]);
            else 
                m_ChildOrder.SetNull();
            if (!(dr["IDParentTreeNode"] is DBNull))
                m_IDParentTreeNode = DWConvertion.ToGuid(dr["IDParentTreeNode"]);
            else
                m_IDParentTreeNode = System.Guid.Empty;
            if (!(dr["IDProjectSharedString"] is DBNull))
                m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
            else
                m_IDProjectSharedString = System.Guid.Empty;
            if (!(dr["IDVisualFrameworkMenu"] is DBNull))
                m_IDVisualFrameworkMenu = DWConvertion.ToGuid(dr["IDVisualFrameworkMenu"]);
            else
                m_IDVisualFrameworkMenu = System.Guid.Empty;
            if (!(dr["Query"] is DBNull))
                m_Query = (String)dr["Query"];
            else 
                m_Query = null;
            if (!(dr["IDSharedMediaIconExpanded"] is DBNull))
                m_IDSharedMediaIconExpanded = DWConvertion.ToGuid(dr["IDSharedMediaIconExpanded"]);
            else
                m_IDSharedMediaIconExpanded = System.Guid.Empty;
            if (!(dr["IDSharedMediaIconCollapsed"] is DBNull))
                m_IDSharedMediaIconCollapsed = DWConvertion.ToGuid(dr["IDSharedMediaIconCollapsed"]);
            else
                m_IDSharedMediaIconCollapsed = System.Guid.Empty;
            // Convert.ToInt32 throws if Identifier is DBNull.
            m_Identifier = Convert.ToInt32(dr["Identifier"]);
        }

        /// <summary>
        /// Each getter loads the members on first access through GetMembers, then returns the
        /// stored field.
        /// </summary>
        public System.Guid ID { get { if (!Loaded) GetMembers(); return m_ID; } }
        public System.Guid IDVisualFramework { get { if (!Loaded) GetMembers(); return m_IDVisualFramework; } }
        public DoubleValue ChildOrder { get { if (!Loaded) GetMembers(); return m_ChildOrder; } }
        public System.Guid IDParentTreeNode { get { if (!Loaded) GetMembers(); return m_IDParentTreeNode; } }
        public System.Guid IDProjectSharedString { get { if (!Loaded) GetMembers(); return m_IDProjectSharedString; } }
        public System.Guid IDVisualFrameworkMenu { get { if (!Loaded) GetMembers(); return m_IDVisualFrameworkMenu; } }
        public string Query { get { if (!Loaded) GetMembers(); return m_Query; } }
        public System.Guid IDSharedMediaIconExpanded { get { if (!Loaded) GetMembers(); return m_IDSharedMediaIconExpanded; } }
        public System.Guid IDSharedMediaIconCollapsed { get { if (!Loaded) GetMembers(); return m_IDSharedMediaIconCollapsed; } }
        public Int32 Identifier { get { if (!Loaded) GetMembers(); return m_Identifier; } }
    }
} // end namespace AlnoLix.Tree
