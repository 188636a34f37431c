/*
 * Holds one history snapshot of an SSO user property value, with three Guid keys and a string, XML
 * text or binary value. RefreshMember copies the columns of a DataRow into private fields. Each
 * public getter checks the inherited Loaded flag and calls GetMembers while it is false, so the
 * first read of any property loads the data and later reads return the stored fields.
 */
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
    /// Contains all information of a SsoManualUserPropertyValueHistory (see ohter members of this Class).
    /// </summary>
    public class SsoManualUserPropertyValueHistory : HistoryBase
    {

        /// <summary>
        /// These fields keep their defaults, Guid.Empty or null, until RefreshMember has run.
        /// </summary>
        private Guid m_ID;
        private Guid m_IDSsoPropertyDefinition;
        private Guid m_IDCombAuthObj;
        private string m_StringValue;
        private string m_XmlValue;
        private byte[] m_BinaryValue;

        /// <summary>
        /// The parent is only passed to HistoryBase; no row is read here.
        /// </summary>
        internal SsoManualUserPropertyValueHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }

        /// <summary>
        /// The Guid columns go through DWConvertion.ToGuid unchecked. Each value column maps DBNull
        /// to null, so an empty string or empty array means the column held that value, not NULL. A
        /// non-NULL value of another type makes the cast throw InvalidCastException.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
            m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
            if (!(dr["StringValue"] is System.DBNull))
                m_StringValue = (string)dr["StringValue"];
            else
                m_StringValue = null;
            if (!(dr["XmlValue"] is System.DBNull))
                m_XmlValue = (string)dr["XmlValue"];
            else
                m_XmlValue = null;
            if (!(dr["BinaryValue"] is System.DBNull))
                m_BinaryValue = (byte[])dr["BinaryValue"];
            else
                m_BinaryValue = null;
        }

        /// <summary>
        /// ID of the DataObject.SsoManualUserPropertyValueHistory as guid.
        /// </summary>
        public Guid ID
        {
            get
            {
                // Every getter repeats this check, so whichever property is read first loads the
                // data for all of them.
                if (!Loaded)
                    GetMembers();
                return m_ID;
            }
        }
        /// <summary>
        /// IDSsoPropertyDefinition of the DataObject.SsoManualUserPropertyValueHistory as guid.
        /// </summary>
        public Guid IDSsoPropertyDefinition
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_IDSsoPropertyDefinition;
            }
        }
        /// <summary>
        /// IDCombAuthObj of the DataObject.SsoManualUserPropertyValueHistory as guid.
        /// </summary>
        public Guid IDCombAuthObj
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_IDCombAuthObj;
            }
        }
        /// <summary>
        /// StringValue of the DataObject.SsoManualUserPropertyValueHistory as string.
        /// </summary>
        public string StringValue
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_StringValue;
            }
        }
        /// <summary>
        /// XmlValue of the DataObject.SsoManualUserPropertyValueHistory as string.
        /// </summary>
        public string XmlValue
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                return m_XmlValue;
            }
        }
        /// <summary>
        /// BinaryValue of the DataObject.SsoManualUserPropertyValueHistory as byte[].
        /// </summary>
        public byte[] BinaryValue
        {
            get
            {
                if (!Loaded)
                    GetMembers();
                // The stored array itself is returned, not a copy, so changing its bytes changes
                // this snapshot.
                return m_BinaryValue;
            }
        }
    }
}
