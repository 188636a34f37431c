/*
 * Holds a historical snapshot of a reporting folder row. RefreshMember maps each column of a
 * DataRow onto a typed field, and each getter calls GetMembers whenever base.Loaded is false
 * before returning that field. Optional ID columns map DBNull to Guid.Empty and optional text
 * columns map it to null, so no getter hands out DBNull. The Properties getter is the exception:
 * it builds a PropertiesHistory from the root, the parent and the stamp version, and never touches
 * the loaded fields.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using System;
    using System.Data;

    public class ReportingFolderHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDReportingParentFolder;
        private string m_Name;
        private Guid m_IDProjectLanguage;
        private string m_Description;
        private Guid m_IDProjectNameSharedString;
        private Guid m_IDReporting;
        private double m_ChildOrder;
        private Guid m_IDReportingPOVAreaBackground;
        private bool m_IsAdhoc;
        private bool m_IsListDependent;
        private bool m_IsPrivate;
        private bool m_IsTemplate;
        private Guid m_IDReportingFolderType;
        private Guid m_IDProjectContent;
        private int m_ProjectContentState;
        private Guid m_IDProjectDescSharedString;

        internal ReportingFolderHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        /// <summary>
        /// Fills every field from one history row. Every column named here must exist in the row,
        /// because the DataRow indexer throws ArgumentException for an unknown column name. Some
        /// columns are read with no DBNull check: ID, IDProjectLanguage, ChildOrder, the four
        /// flags, IDReportingFolderType and ProjectContentState.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = dr["ID"].ToGuid();
            // A DBNull parent folder is stored as Guid.Empty, which is also the value the field
            // holds before any refresh.
            if (!(dr["IDReportingParentFolder"] is DBNull))
            {
                this.m_IDReportingParentFolder = dr["IDReportingParentFolder"].ToGuid();
            }
            else
            {
                this.m_IDReportingParentFolder = Guid.Empty;
            }
            // DBNull is filtered out before the cast, so a null name becomes a null reference
            // instead of an InvalidCastException. Any other non-string column type would still
            // throw that exception.
            if (!(dr["Name"] is DBNull))
            {
                this.m_Name = (string) dr["Name"];
            }
            else
            {
                this.m_Name = null;
            }
            this.m_IDProjectLanguage = dr["IDProjectLanguage"].ToGuid();
            if (!(dr["Description"] is DBNull))
            {
                this.m_Description = (string) dr["Description"];
            }
            else
            {
                this.m_Description = null;
            }
            if (!(dr["IDProjectNameSharedString"] is DBNull))
            {
                this.m_IDProjectNameSharedString = dr["IDProjectNameSharedString"].ToGuid();
            }
            else
            {
                this.m_IDProjectNameSharedString = Guid.Empty;
            }
            if (!(dr["IDReporting"] is DBNull))
            {
                this.m_IDReporting = dr["IDReporting"].ToGuid();
            }
            else
            {
                this.m_IDReporting = Guid.Empty;
            }
            this.m_ChildOrder = Convert.ToDouble(dr["ChildOrder"]);
            if (!(dr["IDReportingPOVAreaBackground"] is DBNull))
            {
                this.m_IDReportingPOVAreaBackground = dr["IDReportingPOVAreaBackground"].ToGuid();
            }
            else
            {
                this.m_IDReportingPOVAreaBackground = Guid.Empty;
            }
            // The four flags use the ToBoolean extension with no DBNull check, unlike the optional
            // ID columns around them.
            this.m_IsAdhoc = dr["IsAdhoc"].ToBoolean();
            this.m_IsListDependent = dr["IsListDependent"].ToBoolean();
            this.m_IsPrivate = dr["IsPrivate"].ToBoolean();
            this.m_IsTemplate = dr["IsTemplate"].ToBoolean();
            this.m_IDReportingFolderType = dr["IDReportingFolderType"].ToGuid();
            if (!(dr["IDProjectContent"] is DBNull))
            {
                this.m_IDProjectContent = dr["IDProjectContent"].ToGuid();
            }
            else
            {
                this.m_IDProjectContent = Guid.Empty;
            }
            // Convert.ToInt32 rounds a non-integer numeric value to the nearest even integer. For
            // example, 2.5 becomes 2 and 3.5 becomes 4.
            this.m_ProjectContentState = Convert.ToInt32(dr["ProjectContentState"]);
            if (!(dr["IDProjectDescSharedString"] is DBNull))
            {
                this.m_IDProjectDescSharedString = dr["IDProjectDescSharedString"].ToGuid();
            }
            else
            {
                this.m_IDProjectDescSharedString = Guid.Empty;
            }
        }

        /// <summary>
        /// Every getter below follows the same lazy-load pattern: it runs GetMembers on a read
        /// while base.Loaded is false, then returns the stored field. None of them calls GetMembers
        /// again while base.Loaded stays true.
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

        public Guid IDReportingParentFolder
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingParentFolder;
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

        public Guid IDProjectLanguage
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectLanguage;
            }
        }

        public string Description
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Description;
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

        public Guid IDReporting
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReporting;
            }
        }

        public double ChildOrder
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ChildOrder;
            }
        }

        public Guid IDReportingPOVAreaBackground
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingPOVAreaBackground;
            }
        }

        public bool IsAdhoc
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IsAdhoc;
            }
        }

        public bool IsListDependent
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IsListDependent;
            }
        }

        public bool IsPrivate
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IsPrivate;
            }
        }

        public bool IsTemplate
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IsTemplate;
            }
        }

        public Guid IDReportingFolderType
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingFolderType;
            }
        }

        public Guid IDProjectContent
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectContent;
            }
        }

        public int ProjectContentState
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ProjectContentState;
            }
        }

        public Guid IDProjectDescSharedString
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectDescSharedString;
            }
        }

        /// <summary>
        /// This value is not cached: each read creates and initializes a new PropertiesHistory, so
        /// two reads give two distinct objects. It skips the Loaded check that the other getters
        /// make, and uses only Root, Parent and StampVersion from the base class.
        /// </summary>
        public PropertiesHistory Properties
        {
            get
            {
                // Init runs before the object is returned. It receives this history's parent, not
                // the history itself, together with this snapshot's StampVersion.
                PropertiesHistory history = new PropertiesHistory(base.Root());
                history.Init(base.Parent(), base.StampVersion);
                return history;
            }
        }
    }
}
