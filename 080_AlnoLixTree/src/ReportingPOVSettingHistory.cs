/*
 * Holds a historical snapshot of a reporting POV setting row. RefreshMember maps one DataRow onto
 * typed fields, and every getter calls GetMembers whenever base.Loaded is false before returning
 * its field. Optional ID columns map DBNull to Guid.Empty and optional text columns map it to
 * null. The two integer columns, FormatType and ListType, are held in IntValue objects, which
 * RefreshMember either gives a value or puts through SetNull.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using System;
    using System.Data;

    public class ReportingPOVSettingHistory : HistoryBase
    {
        private Guid m_ID;
        private string m_Name;
        private Guid m_IDReportingTreeItem;
        private Guid m_IDReportingPOV;
        private Guid m_IDProjectList;
        private Guid m_IDProjectVariable;
        private Guid m_IDReportingPOVLayout;
        private Guid m_IDProjectNameSharedString;
        private string m_AliasValue;
        private string m_Value;
        private string m_List;
        private string m_ListValue;
        private bool m_IsEmpty;
        private bool m_IsListEmpty;
        private bool m_IsHidden;
        /// <summary>
        /// Both IntValue fields are created once with IntValue.DefaultValue. RefreshMember then
        /// sets their Value or calls SetNull on them instead of assigning a new IntValue.
        /// </summary>
        private IntValue m_FormatType = new IntValue(IntValue.DefaultValue, false);
        private IntValue m_ListType = new IntValue(IntValue.DefaultValue, false);

        internal ReportingPOVSettingHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        /// <summary>
        /// Only ID, IDReportingTreeItem, IDReportingPOV and the three flags are read without a
        /// DBNull check; every other column is handled as optional. Every column named here must
        /// exist in the row, or the DataRow indexer throws ArgumentException.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = dr["ID"].ToGuid();
            if (!(dr["Name"] is DBNull))
            {
                this.m_Name = (string) dr["Name"];
            }
            else
            {
                this.m_Name = null;
            }
            this.m_IDReportingTreeItem = dr["IDReportingTreeItem"].ToGuid();
            this.m_IDReportingPOV = dr["IDReportingPOV"].ToGuid();
            // The four optional ID columns each fall back to Guid.Empty when DBNull:
            // IDProjectList, IDProjectVariable, IDReportingPOVLayout and
            // IDProjectNameSharedString.
            if (!(dr["IDProjectList"] is DBNull))
            {
                this.m_IDProjectList = dr["IDProjectList"].ToGuid();
            }
            else
            {
                this.m_IDProjectList = Guid.Empty;
            }
            if (!(dr["IDProjectVariable"] is DBNull))
            {
                this.m_IDProjectVariable = dr["IDProjectVariable"].ToGuid();
            }
            else
            {
                this.m_IDProjectVariable = Guid.Empty;
            }
            if (!(dr["IDReportingPOVLayout"] is DBNull))
            {
                this.m_IDReportingPOVLayout = dr["IDReportingPOVLayout"].ToGuid();
            }
            else
            {
                this.m_IDReportingPOVLayout = Guid.Empty;
            }
            if (!(dr["IDProjectNameSharedString"] is DBNull))
            {
                this.m_IDProjectNameSharedString = dr["IDProjectNameSharedString"].ToGuid();
            }
            else
            {
                this.m_IDProjectNameSharedString = Guid.Empty;
            }
            // The four text columns, AliasValue, Value, List and ListValue, become null on DBNull.
            // Otherwise the cast requires the column to hold a string and throws
            // InvalidCastException for any other type.
            if (!(dr["AliasValue"] is DBNull))
            {
                this.m_AliasValue = (string) dr["AliasValue"];
            }
            else
            {
                this.m_AliasValue = null;
            }
            if (!(dr["Value"] is DBNull))
            {
                this.m_Value = (string) dr["Value"];
            }
            else
            {
                this.m_Value = null;
            }
            if (!(dr["List"] is DBNull))
            {
                this.m_List = (string) dr["List"];
            }
            else
            {
                this.m_List = null;
            }
            if (!(dr["ListValue"] is DBNull))
            {
                this.m_ListValue = (string) dr["ListValue"];
            }
            else
            {
                this.m_ListValue = null;
            }
            // The flags go through the ToBoolean extension with no DBNull check, unlike the
            // optional columns around them.
            this.m_IsEmpty = dr["IsEmpty"].ToBoolean();
            this.m_IsListEmpty = dr["IsListEmpty"].ToBoolean();
            this.m_IsHidden = dr["IsHidden"].ToBoolean();
            // On DBNull, SetNull is called on the IntValue instead of writing a number into it.
            // Otherwise Convert.ToInt32 converts the column value; for example, a decimal 2
            // becomes 2 and a double 2.5 becomes 2 by rounding to even.
            if (!(dr["FormatType"] is DBNull))
            {
                this.m_FormatType.Value = Convert.ToInt32(dr["FormatType"]);
            }
            else
            {
                this.m_FormatType.SetNull();
            }
            if (!(dr["ListType"] is DBNull))
            {
                this.m_ListType.Value = Convert.ToInt32(dr["ListType"]);
            }
            else
            {
                this.m_ListType.SetNull();
            }
        }

        /// <summary>
        /// All getters share one lazy-load rule: a read while base.Loaded is false runs GetMembers
        /// first. Otherwise the stored field is returned directly.
        /// </summary>
        public Guid ID
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ID;
            }
        }

        public string Name
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Name;
            }
        }

        public Guid IDReportingTreeItem
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingTreeItem;
            }
        }

        public Guid IDReportingPOV
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingPOV;
            }
        }

        public Guid IDProjectList
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectList;
            }
        }

        public Guid IDProjectVariable
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectVariable;
            }
        }

        public Guid IDReportingPOVLayout
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingPOVLayout;
            }
        }

        public Guid IDProjectNameSharedString
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectNameSharedString;
            }
        }

        public string AliasValue
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_AliasValue;
            }
        }

        public string Value
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Value;
            }
        }

        public string List
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_List;
            }
        }

        public string ListValue
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ListValue;
            }
        }

        /// <summary>
        /// IsEmpty and IsListEmpty come from their own columns, not from whether Value or ListValue
        /// is null. A row can therefore carry a flag and a text value that disagree.
        /// </summary>
        public bool IsEmpty
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IsEmpty;
            }
        }

        public bool IsListEmpty
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IsListEmpty;
            }
        }

        public bool IsHidden
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IsHidden;
            }
        }

        /// <summary>
        /// Returns the IntValue field itself rather than a plain int. Callers read the number, or
        /// the state SetNull left, through IntValue's own members.
        /// </summary>
        public IntValue FormatType
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_FormatType;
            }
        }

        /// <summary>
        /// Like FormatType, this returns the IntValue field rather than an int. A DBNull ListType
        /// therefore reaches callers as whatever state SetNull left, not as a number.
        /// </summary>
        public IntValue ListType
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ListType;
            }
        }
    }
}
