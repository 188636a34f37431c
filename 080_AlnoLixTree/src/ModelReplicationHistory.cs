/*
 * Holds one historical snapshot of a model replication record. RefreshMember copies each column of
 * a data row into a private field, turning database nulls into null strings or Guid.Empty. Every
 * public getter first calls GetMembers while Loaded is false, then returns its field, so the
 * fields are filled before anyone reads them. There are no setters, so nothing here writes values
 * back.
 */
using System;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ModelReplicationHistory : HistoryBase
    {

        /// <summary>
        /// Only passes the owning object to HistoryBase; the fields keep their defaults until
        /// RefreshMember runs.
        /// </summary>
        internal ModelReplicationHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }

        private System.Guid m_ID;
        private System.Guid m_IDModel;
        private string m_Name;
        private string m_Description;
        private bool m_UseExternalFile;
        private string m_ExternalFilename;
        /// <summary>
        /// Guid.Empty here means the row held DBNull for IDLastReplicationVariableSet, because
        /// RefreshMember maps a null column to it.
        /// </summary>
        private System.Guid m_IDLastReplicationVariableSet;
        private string m_LastVariableInit;
        private string m_LastParmeterFilename;

        #region RefreshMember

        /// <summary>
        /// Name is cast straight to string, so the row must carry a non-null Name. ID, IDModel and
        /// UseExternalFile go through DWConvertion without a DBNull check. The other five columns
        /// are checked and mapped to null or Guid.Empty.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModel"]);
            m_Name = (string)dr["Name"];
            if (dr["Description"] is DBNull == false)
            {
                m_Description = (string)dr["Description"];
            }
            else
            {
                m_Description = null;
            }
            m_UseExternalFile = AlnoLix.Tools.DWConvertion.ToBoolean(dr["UseExternalFile"]);
            if (dr["ExternalFilename"] is DBNull == false)
            {
                m_ExternalFilename = (string)dr["ExternalFilename"];
            }
            else
            {
                m_ExternalFilename = null;
            }
            if (dr["IDLastReplicationVariableSet"] is DBNull == false)
            {
                m_IDLastReplicationVariableSet = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDLastReplicationVariableSet"]);
            }
            else
            {
                m_IDLastReplicationVariableSet = System.Guid.Empty;
            }
            if (dr["LastVariableInit"] is DBNull == false)
            {
                m_LastVariableInit = (string)dr["LastVariableInit"];
            }
            else
            {
                m_LastVariableInit = null;
            }
            if (dr["LastParmeterFilename"] is DBNull == false)
            {
                m_LastParmeterFilename = (string)dr["LastParmeterFilename"];
            }
            else
            {
                m_LastParmeterFilename = null;
            }
        }
        #endregion  //Refresh
        /// <summary>
        /// Every getter follows the same pattern: if Loaded is false, GetMembers is called first
        /// and the cached field is returned afterwards; once Loaded is true the field is returned
        /// directly.
        /// </summary>
        public System.Guid ID
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_ID;
            }
        }
        public System.Guid IDModel
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_IDModel;
            }
        }
        public string Name
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_Name;
            }
        }
        /// <summary>
        /// Null when the stored Description column was DBNull.
        /// </summary>
        public string Description
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_Description;
            }
        }
        public bool UseExternalFile
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_UseExternalFile;
            }
        }
        public string ExternalFilename
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_ExternalFilename;
            }
        }
        /// <summary>
        /// Returns Guid.Empty rather than a null value when the stored column was DBNull.
        /// </summary>
        public System.Guid IDLastReplicationVariableSet
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_IDLastReplicationVariableSet;
            }
        }
        public string LastVariableInit
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_LastVariableInit;
            }
        }
        /// <summary>
        /// Null when the stored LastParmeterFilename column was DBNull.
        /// </summary>
        public string LastParmeterFilename
        {
            get
            {
                if (!Loaded)
                {
                    this.GetMembers();
                }
                return m_LastParmeterFilename;
            }

        }
    }
}
