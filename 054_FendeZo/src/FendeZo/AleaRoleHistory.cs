/*
 * Holds one past version of a role record as read-only values for COM clients. RefreshMember
 * copies the ID, project-or-model ID, name, description and child order out of a DataRow, turning
 * DBNull into a null string or a null-marked DoubleValue. Each property getter calls GetMembers
 * first while Loaded is false, then returns the stored field. Any exception, including one from
 * that lazy load, is rethrown wrapped in a COMTreeException.
 */
using System;
using System.Data;
using System.ComponentModel;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using System.Runtime.InteropServices;

namespace FendeZo
{
    #region AleaRoleHistory

    /// <summary>
    /// Read-only snapshot of one past role version; Description and ChildOrder may be null in the
    /// row, but Name may not.
    /// </summary>
    [ComVisible(true)]
    [Guid("1ad4853b-1479-4813-9986-d7e510470276")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("AleaRoleHistory containing an old version of AleaRole ")]
    public class AleaRoleHistory : HistoryBase
    {
        #region localdeclarations

        /// <summary>
        /// The Guid fields are stored as values and turned into strings only when read.
        /// </summary>
        private System.Guid m_ID;
        private System.Guid m_IDProjectOrModel;
        private string m_Name;
        private string m_Description;
        /// <summary>
        /// Starts as the default value; RefreshMember either sets it or marks it null, so readers
        /// must check the null state before using Value.
        /// </summary>
        private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue,false);
        #endregion	// localdeclarations

        internal AleaRoleHistory(Root root, DataObjectBase Parent)
            :
            base(root, Parent)
        {
        }

        /// <summary>
        /// Reuses the existing m_ChildOrder instance rather than creating a new one, so a
        /// DoubleValue already handed out by ChildOrder changes on the next refresh.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
            // The direct cast throws InvalidCastException if the column holds DBNull.
            m_Name = (string)dr["Name"];
            // DBNull is tested before casting because casting DBNull.Value to string would throw.
            if (!(dr["Description"] is DBNull))
                m_Description = (string)dr["Description"];
            else
                m_Description = null;
            if (!(dr["ChildOrder"] is DBNull))
                m_ChildOrder.Value = (double)dr["ChildOrder"];
            else
                m_ChildOrder.SetNull();
        }

        [DispId(100)]
        [Description("ID of the object")]
        public string ID
        {
            get
            {
                // The try also covers GetMembers, so a load failure reaches the caller as a
                // COMTreeException and not as the original exception type.
                try
                {
                    if (!Loaded)
                        GetMembers();

                    // Guid.ToString uses the default hyphenated format with lowercase hex digits.
                    return this.m_ID.ToString();
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(110)]
        [Description("Referenced ID of either project or any model")]
        public string IDProjectOrModel
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    return this.m_IDProjectOrModel.ToString();
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(120)]
        [Description("Unique name of the role within the parent")]
        public string Name
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    return this.m_Name;
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(130)]
        [Description("Description of the role")]
        public string Description
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    // Returns null, not an empty string, when the row's Description was DBNull, so
                    // callers must check for null.
                    return this.m_Description;
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(140)]
        [Description("ChildOrder for the ranking of roles in case of preferred role")]
        public DoubleValue ChildOrder
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    // Returns the field itself, not a copy, so a change by a caller alters this
                    // snapshot.
                    return this.m_ChildOrder;
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

    }
    #endregion AleaRoleHistory
}
