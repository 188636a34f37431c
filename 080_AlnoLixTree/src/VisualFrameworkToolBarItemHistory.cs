using System;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// History object for the VisualFrameworkToolBarItem.
    /// </summary>
    public class VisualFrameworkToolBarItemHistory : HistoryBase
    {
        internal VisualFrameworkToolBarItemHistory(DataObjectBase Parent) : base(Parent)
        {
        }
        private Guid m_ID;
        private Guid m_IDVisualFrameworkToolBar;
        private Guid m_IDToolBarItemType;
        private bool m_IsSeparator;
        /// <summary>
        /// Starts with the default value and not null; RefreshMember then sets it to the column
        /// value or to null.
        /// </summary>
        private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);
        private Guid m_IDVisualFrameworkMenuItem;
        private Guid m_IDSharedMediaIcon;
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            // ID, IDVisualFrameworkToolBar, IDToolBarItemType and IsSeparator are converted
            // without a DBNull check; only the three columns below may be NULL.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDVisualFrameworkToolBar = DWConvertion.ToGuid(dr["IDVisualFrameworkToolBar"]);
            m_IDToolBarItemType = DWConvertion.ToGuid(dr["IDToolBarItemType"]);
            m_IsSeparator = DWConvertion.ToBoolean(dr["IsSeparator"]);
            // A NULL ChildOrder is kept as a null DoubleValue, not zero, so callers can tell "not
            // set" apart from position 0.
            if (!(dr["ChildOrder"] is System.DBNull))
            {
                m_ChildOrder.Value = Convert.ToDouble(dr["ChildOrder"]);
            }
            else
            {
                m_ChildOrder.SetNull();
            }
            // A NULL foreign key is read as Guid.Empty, so an empty Guid here means no linked menu
            // item.
            if (!(dr["IDVisualFrameworkMenuItem"] is System.DBNull))
            {
                m_IDVisualFrameworkMenuItem = DWConvertion.ToGuid(dr["IDVisualFrameworkMenuItem"]);
            }
            else
            {
                m_IDVisualFrameworkMenuItem = Guid.Empty;
            }
            // Same rule as above: a NULL icon reference becomes Guid.Empty.
            if (!(dr["IDSharedMediaIcon"] is System.DBNull))
            {
                m_IDSharedMediaIcon = DWConvertion.ToGuid(dr["IDSharedMediaIcon"]);
            }
            else
            {
                m_IDSharedMediaIcon = Guid.Empty;
            }
        }
        /// <summary>
        /// ID as key for the table VisualFrameworkToolBarItem.
        /// </summary>
        public Guid ID
        {
            get {
                // Members are fetched on first access; every getter runs this check so any
                // property can be read first.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
        /// <summary>
        /// ID of a VisualFrameworkToolBar. If the ToolBarItemType is 'Group', this is the GUID of a
        /// VisualFrameworkMenuItemGroup in ObjectDB.
        /// </summary>
        public Guid IDVisualFrameworkToolBar
        {
            get {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDVisualFrameworkToolBar;
            }
        }
        /// <summary>
        /// ID of a ToolBarItemType; Identifies the type of the toolbar item.
        /// </summary>
        public Guid IDToolBarItemType
        {
            get {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDToolBarItemType;
            }
        }

        /// <summary>
        /// If true, an entry for the menu will be set to '-'.
        /// </summary>
        public bool IsSeparator
        {
            get {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IsSeparator;
            }
        }
        /// <summary>
        /// Specifies the position of the menu in a menu tree that contains more than one entry on the same level.
        /// If not set, the table value will be ignored.
        /// </summary>
        public DoubleValue ChildOrder
        {
            get {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ChildOrder;
            }
        }
        /// <summary>
        /// Foreign key to the table VisualFrameworkMenuItem.
        /// </summary>
        public Guid IDVisualFrameworkMenuItem
        {
            get {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDVisualFrameworkMenuItem;
            }
        }
        /// <summary>
        /// Foreign key to the table Icon.
        /// </summary>
        public Guid IDSharedMediaIcon
        {
            get {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDSharedMediaIcon;
            }
        }
    }
}
