/*
 * Holds one historical version of a data object and loads its column values from the server only
 * when first needed. RefreshStamp fills the stamp fields from a row. GetMembers then asks the
 * root's data object for the parent's history at the stored version and passes the first row
 * returned to the subclass's RefreshMember. The Loaded flag lets subclass getters trigger that
 * query once. The StampReason property reads the same integer as StampStatus.
 */
using System;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
    /// <summary>
    /// History base for all other history objects
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Guid("4976D13E-13C3-422d-B500-AB772C370544")]
    [DescriptionAttribute("History base for all other history objects")]
    [ComVisible(true)]
    public abstract class HistoryBase
    {
        /// <summary>
        /// Column names that RefreshStamp reads; each must be present in the row, or the indexer
        /// throws.
        /// </summary>
        internal const string MEMBER_VERSION    = "StampVersion";
        internal const string MEMBER_ACTOR      = "StampActor";
        internal const string MEMBER_TIME       = "StampTime";
        internal const string MEMBER_STATUS     = "StampStatus";

        // Property backing store
        private int     m_StampVersion;
        private string  m_StampActor;
        private DateTime m_StampTime;
        private int     m_StampStatus;
        private Root    m_Root;
        private DataObjectBase m_Parent;

        private bool    m_Loaded;

        internal HistoryBase (Root root, DataObjectBase Parent)
        {
            m_Root      = root;
            m_Parent    = Parent;
        }

        /// <summary>
        /// Direct casts, so a DBNull or a value of another type in any stamp column throws
        /// InvalidCastException.
        /// </summary>
        internal void RefreshStamp(DataRow dr)
        {
            m_StampVersion  = (int)dr[MEMBER_VERSION];
            m_StampActor    = (string)dr[MEMBER_ACTOR];
            m_StampStatus   = (int)dr[MEMBER_STATUS];
            m_StampTime     = (DateTime)dr[MEMBER_TIME];
        }

        /// <summary>
        /// Queries by the parent's object type, its identification as an upper-case string, and
        /// m_StampVersion. Call RefreshStamp first; otherwise the version is still 0.
        /// </summary>
        internal void GetMembers()
        {
            try
            {
                DataTable dt = m_Root.Data.SelectObjectHistory(
                    m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper(),  // use id for reference
                    m_StampVersion);

                // get the first object if any
                if (dt != null && dt.Rows.Count > 0)
                {
                    // Only the first row is used even if the query returns several.
                    RefreshMember(dt.Rows[0]);
                }

                // Set even when no row came back, so an empty result is not queried again and the
                // fields keep their defaults.
                m_Loaded = true;
            }
            catch(Exception ex)
            {
                throw ex;
            }
        }

        internal abstract void RefreshMember(DataRow dr);
        internal Root Root()
        {
            return m_Root;
        }

        internal DataObjectBase Parent()
        {
            return m_Parent;
        }

        internal bool Loaded
        {
            get {return m_Loaded;}
        }
        /// <summary>
        /// read-only Version of the history object
        /// </summary>
        public int StampVersion
        {
            [DispId(300000)]
            [Description("read-only Version of the history object")]
            get {return m_StampVersion;}
        }
        /// <summary>
        /// Actor of the entry
        /// </summary>
        public string StampActor
        {
            [DispId(300001)]
            [Description("Actor of the entry")]
            get {return m_StampActor;}
        }
        /// <summary>
        /// Time of the action
        /// </summary>
        public DateTime StampTime
        {
            [DispId(300002)]
            [Description("Time of the action")]
            get {return m_StampTime;}
        }
        /// <summary>
        /// Status of the action
        /// </summary>
        public int StampStatus
        {
            [DispId(300003)]
            [Description("Status of the action")]
            get {return m_StampStatus;}
        }

        /// <summary>
        /// reason of generating the history item
        /// </summary>
        public EReasonType StampReason
        {
            // Same stored integer as StampStatus, cast to EReasonType; a status value must match
            // an EReasonType member for this to read meaningfully.
            [DispId(300004)]
            [Description("reason of generating the history item")]
            get {return (EReasonType)m_StampStatus;}
        }

    }
}
