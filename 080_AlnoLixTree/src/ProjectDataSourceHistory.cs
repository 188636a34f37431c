/*
 * Holds one read-only historical snapshot of a project data source row. RefreshMember fills it
 * from a DataRow, and it is read through getters that have no setters. Each getter checks the base
 * class's Loaded flag and calls GetMembers when it is false, so the fields are filled on first
 * read rather than at construction. Nullable string columns become null, nullable integer columns
 * become IntValue instances marked null, and nullable GUID columns become Guid.Empty. All other
 * columns are treated as required.
 */
using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    #region ProjectDataSourceHistory class
    /// <summary>
    /// HistoryBase supplies Loaded and GetMembers; this class only maps columns to fields and
    /// exposes them.
    /// </summary>
    public class ProjectDataSourceHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDProject;
        private Guid m_IDDatabaseProvider;
        private string m_Name;
        private string m_Description;
        private string m_ConnectionString;
        /// <summary>
        /// Created up front with IntValue.DefaultValue so RefreshMember can set Value or call
        /// SetNull on an existing instance. The same holds for m_SchemaTSRequest,
        /// m_PlatoPlaceHolder and m_PlatoUIDGeneration below.
        /// </summary>
        private IntValue m_ConnectionTimeout = new IntValue(IntValue.DefaultValue, false);
        private string m_DatabasePath;
        private int m_ClusteringSlag;
        private IntValue m_SchemaTSRequest = new IntValue(IntValue.DefaultValue, false);
        private bool m_UseLanguageOfUser;
        private int m_WebLocalTrans;
        private int m_WinLocalTrans;
        private IntValue m_PlatoPlaceHolder = new IntValue(IntValue.DefaultValue, false);
        private IntValue m_PlatoUIDGeneration = new IntValue(IntValue.DefaultValue, false);
        private string m_XML;
        private Guid m_IDXMLDefinition;
        private Guid m_IDDatabaseAuthenticationType;
        private Guid m_IDDatabaseProviderType;
        private Guid m_IDProjectContent;
        private int m_ProjectContentState;



        #region Generated Methods
        /// <summary>
        /// Only hands the parent to HistoryBase, so every field keeps its default value until
        /// RefreshMember runs.
        /// </summary>
        internal ProjectDataSourceHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }
        #endregion Generated Methods
    
        #region Member Setter
        /// <summary>
        /// Copies all twenty-one columns named here into the matching fields. The row must carry
        /// every one of them, since the DataRow indexer throws ArgumentException for a missing
        /// column name.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
            m_IDDatabaseProvider = DWConvertion.ToGuid(dr["IDDatabaseProvider"]);
            // Name is cast without a DBNull check, so a DBNull Name throws InvalidCastException;
            // this column must hold a string.
            m_Name = (string)dr["Name"];
            if (!(dr["Description"] is DBNull))
            {
                m_Description = (string)dr["Description"];
            }
            else
            {
                m_Description = null;
            }
            if (!(dr["ConnectionString"] is DBNull))
            {
                m_ConnectionString = (string)dr["ConnectionString"];
            }
            else
            {
                m_ConnectionString = null;
            }
            // Example: a ConnectionTimeout cell holding 30 sets Value to 30, while DBNull calls
            // SetNull instead. This keeps the missing case distinct from any number, including
            // zero.
            if (!(dr["ConnectionTimeout"] is DBNull))
            {
                m_ConnectionTimeout.Value = Convert.ToInt32(dr["ConnectionTimeout"]);
            }
            else
            {
                m_ConnectionTimeout.SetNull();
            }
            if (!(dr["DatabasePath"] is DBNull))
            {
                m_DatabasePath = (string)dr["DatabasePath"];
            }
            else
            {
                m_DatabasePath = null;
            }
            // ClusteringSlag, WebLocalTrans, WinLocalTrans and ProjectContentState go through
            // Convert.ToInt32 with no DBNull branch. Convert.ToInt32 on DBNull.Value throws
            // InvalidCastException, so these columns must be non-null.
            m_ClusteringSlag = Convert.ToInt32(dr["ClusteringSlag"]);
            if (!(dr["SchemaTSRequest"] is DBNull))
            {
                m_SchemaTSRequest.Value = Convert.ToInt32(dr["SchemaTSRequest"]);
            }
            else
            {
                m_SchemaTSRequest.SetNull();
            }
            // UseLanguageOfUser has no DBNull branch either; its conversion is left entirely to
            // DWConvertion.ToBoolean.
            m_UseLanguageOfUser = DWConvertion.ToBoolean(dr["UseLanguageOfUser"]);
            m_WebLocalTrans = Convert.ToInt32(dr["WebLocalTrans"]);
            m_WinLocalTrans = Convert.ToInt32(dr["WinLocalTrans"]);
            if (!(dr["PlatoPlaceHolder"] is DBNull))
            {
                m_PlatoPlaceHolder.Value = Convert.ToInt32(dr["PlatoPlaceHolder"]);
            }
            else
            {
                m_PlatoPlaceHolder.SetNull();
            }
            if (!(dr["PlatoUIDGeneration"] is DBNull))
            {
                m_PlatoUIDGeneration.Value = Convert.ToInt32(dr["PlatoUIDGeneration"]);
            }
            else
            {
                m_PlatoUIDGeneration.SetNull();
            }
            if (!(dr["XML"] is DBNull))
            {
                m_XML = (string)dr["XML"];
            }
            else
            {
                m_XML = null;
            }
            // Nullable GUID columns map DBNull to Guid.Empty, so Guid.Empty is the value that
            // marks an absent reference. The same holds for the three GUID columns after this one.
            if (!(dr["IDXMLDefinition"] is DBNull))
            {
                m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
            }
            else
            {
                m_IDXMLDefinition = Guid.Empty;
            }
            if (!(dr["IDDatabaseAuthenticationType"] is DBNull))
            {
                m_IDDatabaseAuthenticationType = DWConvertion.ToGuid(dr["IDDatabaseAuthenticationType"]);
            }
            else
            {
                m_IDDatabaseAuthenticationType = Guid.Empty;
            }
            if (!(dr["IDDatabaseProviderType"] is DBNull))
            {
                m_IDDatabaseProviderType = DWConvertion.ToGuid(dr["IDDatabaseProviderType"]);
            }
            else
            {
                m_IDDatabaseProviderType = Guid.Empty;
            }
            if (!(dr["IDProjectContent"] is DBNull))
            {
                m_IDProjectContent = DWConvertion.ToGuid(dr["IDProjectContent"]);
            }
            else
            {
                m_IDProjectContent = Guid.Empty;
            }
            m_ProjectContentState = Convert.ToInt32(dr["ProjectContentState"]);
        }
        #endregion Member Setter
    
        #region Accessors
        /// <summary>
        /// Every getter below follows the same pattern: load on demand through GetMembers when
        /// Loaded is false, then return the field. There are no setters, so a snapshot is not
        /// altered through this class.
        /// </summary>
        public Guid ID
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_ID;
            }
        }
        public Guid IDProject
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDProject;
            }
        }
        public Guid IDDatabaseProvider
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDDatabaseProvider;
            }
        }
        public string Name
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_Name;
            }
        }
        public string Description
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_Description;
            }
        }
        public string ConnectionString
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_ConnectionString;
            }
        }
        /// <summary>
        /// Returns the IntValue field, whose null state RefreshMember set when the
        /// ConnectionTimeout cell was DBNull.
        /// </summary>
        public IntValue ConnectionTimeout
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_ConnectionTimeout;
            }
        }
        public string DatabasePath
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_DatabasePath;
            }
        }
        public int ClusteringSlag
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_ClusteringSlag;
            }
        }
        public IntValue SchemaTSRequest
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_SchemaTSRequest;
            }
        }
        public bool UseLanguageOfUser
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_UseLanguageOfUser;
            }
        }
        public int WebLocalTrans
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_WebLocalTrans;
            }
        }
        public int WinLocalTrans
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_WinLocalTrans;
            }
        }
        public IntValue PlatoPlaceHolder
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_PlatoPlaceHolder;
            }
        }
        public IntValue PlatoUIDGeneration
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_PlatoUIDGeneration;
            }
        }
        /// <summary>
        /// Returns the XML text exactly as read, or null when the column was DBNull; no parsing
        /// happens here.
        /// </summary>
        public string XML
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_XML;
            }
        }
        public Guid IDXMLDefinition
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDXMLDefinition;
            }
        }
        public Guid IDDatabaseAuthenticationType
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDDatabaseAuthenticationType;
            }
        }
        public Guid IDDatabaseProviderType
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDDatabaseProviderType;
            }
        }
        public Guid IDProjectContent
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDProjectContent;
            }
        }
        /// <summary>
        /// A plain int from a required column, unlike the nullable IDProjectContent above, which
        /// can come back as Guid.Empty.
        /// </summary>
        public int ProjectContentState
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_ProjectContentState;
            }
        }
        #endregion Accessors

    }
    #endregion ProjectDataSourceHistory class
}
