using System;
using System.Data;
using AlnoLix.LogAPI;
using AlnoLix.LogAPI.TransactionLog;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Contains all information of a SsoProviderEntryHistory (see ohter members of this Class).
    /// </summary>
    public class SsoProviderEntryHistory : HistoryBase
    {

        private Guid m_ID;
        private Guid m_SSOType;
        private string m_Path;
        private string m_Version;
        private byte[] m_Assembly;
        private string m_Parameter;
        private byte[] m_Information;
        private Guid m_IDVersion;

        internal SsoProviderEntryHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            // Each column is read from the row on every refresh, so a reload replaces all cached
            // values of this history entry.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_SSOType = DWConvertion.ToGuid(dr["SSOType"]);
            // Path, Version, Assembly and Information are cast without a DBNull check; a NULL in
            // any of these columns throws InvalidCastException here.
            m_Path = (string)dr["Path"];
            m_Version = (string)dr["Version"];
            m_Assembly = (byte[])dr["Assembly"];
            // Parameter is the only nullable column of this entry; a DBNull becomes a null string
            // rather than an empty one.
            if (!(dr["Parameter"] is System.DBNull))
                m_Parameter = (string)dr["Parameter"];
            else
                m_Parameter = null;
            m_Information = (byte[])dr["Information"];
            m_IDVersion = DWConvertion.ToGuid(dr["IDVersion"]);
        }

        /// <summary>
        /// ID of the DataObject.SsoProviderEntryHistory as guid.
        /// </summary>
        public Guid ID
        {
            get
            {
                // Every getter loads the whole row on first access, so reading any single property
                // fills all members at once.
                if (!Loaded)
                    GetMembers();
                return m_ID;
            }
        }
        /// <summary>
        /// SSOType of the DataObject.SsoProviderEntryHistory as guid.
        /// </summary>
        public Guid SSOType
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_SSOType;
            }
        }
        /// <summary>
        /// Path of the DataObject.SsoProviderEntryHistory as string.
        /// </summary>
        public string Path
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_Path;
            }
        }
        /// <summary>
        /// Version of the DataObject.SsoProviderEntryHistory as string.
        /// </summary>
        public string Version
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_Version;
            }
        }
        /// <summary>
        /// Assembly of the DataObject.SsoProviderEntryHistory as byte[].
        /// </summary>
        public byte[] Assembly
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_Assembly;
            }
        }
        /// <summary>
        /// Parameter of the DataObject.SsoProviderEntryHistory as string.
        /// </summary>
        public string Parameter
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_Parameter;
            }
        }
        /// <summary>
        /// Information of the DataObject.SsoProviderEntryHistory as byte[].
        /// </summary>
        public byte[] Information
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_Information;
            }
        }
        /// <summary>
        /// IDVersion of the DataObject.SsoProviderEntryHistory as guid.
        /// </summary>
        public Guid IDVersion
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_IDVersion;
            }
        }
    }
}
