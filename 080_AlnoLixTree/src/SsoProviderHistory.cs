/*
 * Holds one historical version of an SSO provider record: its id, its SSOType, path, version,
 * parameter text and two byte arrays. RefreshMember copies these from a DataRow into fields. Each
 * property calls GetMembers first when the object is not Loaded, so reading any property can
 * trigger a load.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    public class SsoProviderHistory : HistoryBase
    {
       #region Members

           private System.Guid	m_ID;
           private System.Guid	m_SSOType;
           private System.String	m_Path;
           private System.String	m_Version;
           private System.Byte[]	m_Assembly;
           private System.String	m_Parameter;
           private System.Byte[]	m_Information;	

       #endregion

        #region constructor
        internal SsoProviderHistory(DataObjectBase Parent)
            : base(Parent)
         {}
        #endregion

        #region Initiator
        /// <summary>
        /// The Guid columns go through DWConvertion.ToGuid, and the other columns are cast
        /// directly. A DBNull in Path, Version, Assembly or Information therefore makes its cast
        /// throw, leaving the later fields unset.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_SSOType = DWConvertion.ToGuid(dr["SSOType"]);
            m_Path = (System.String) dr["Path"];
            m_Version = (System.String) dr["Version"];
            m_Assembly = (System.Byte[]) dr["Assembly"];
            // Parameter is the only column checked for DBNull, and it maps to a null string.
            if(!(dr["Parameter"] is System.DBNull))
                m_Parameter = (System.String) dr["Parameter"];
            else
                m_Parameter = null;
            m_Information = (System.Byte[]) dr["Information"];

            }
        #endregion

        #region Properties
        public System.Guid ID{get{if (!Loaded) GetMembers(); return m_ID;}}
        public System.Guid SSOType{get{if (!Loaded) GetMembers(); return m_SSOType;}}
        public System.String Path{get{if (!Loaded) GetMembers(); return m_Path;}}
        public System.String Version{get{if (!Loaded) GetMembers(); return m_Version;}}
        public System.Byte[] Assembly{get{if (!Loaded) GetMembers(); return m_Assembly;}}
        public System.String Parameter{get{if (!Loaded) GetMembers(); return m_Parameter;}}
        public System.Byte[] Information{get{if (!Loaded) GetMembers(); return m_Information;}}
        #endregion



    }
}
