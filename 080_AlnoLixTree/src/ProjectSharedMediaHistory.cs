/*
 * Holds one historical snapshot of a project's shared media item, including its binary content.
 * RefreshMember copies nine columns from a DataRow. It maps DBNull to null for the description,
 * media bytes and file name, and to Guid.Empty for IDProjectContent. Each getter calls GetMembers
 * when Loaded is false before returning its field.
 */
using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    #region ProjectSharedMediaHistory class
    public class ProjectSharedMediaHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDProject;
        private string m_Name;
        private string m_Description;
        private Guid m_IDProjectMediaType;
        private byte[] m_MediaStream;
        private string m_Filename;
        private Guid m_IDProjectContent;
        private int m_ProjectContentState;



        #region Generated Methods
        internal ProjectSharedMediaHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }
        #endregion Generated Methods
    
        #region Member Setter
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
            // Name, IDProjectMediaType and ProjectContentState have no DBNull branch. A DBNull
            // Name fails the string cast with InvalidCastException, and a DBNull
            // ProjectContentState makes Convert.ToInt32 throw the same exception.
            m_Name = (string)dr["Name"];
            if (!(dr["Description"] is DBNull))
            {
                m_Description = (string)dr["Description"];
            }
            else
            {
                m_Description = null;
            }
            m_IDProjectMediaType = DWConvertion.ToGuid(dr["IDProjectMediaType"]);
            if (!(dr["MediaStream"] is DBNull))
            {
                // The cast stores the array reference obtained from the row; the bytes themselves
                // are not duplicated.
                m_MediaStream = (Byte[])dr["MediaStream"];
            }
            else
            {
                m_MediaStream = null;
            }
            if (!(dr["Filename"] is DBNull))
            {
                m_Filename = (string)dr["Filename"];
            }
            else
            {
                m_Filename = null;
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
        public Guid IDProjectMediaType
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDProjectMediaType;
            }
        }
        /// <summary>
        /// Returns the stored array itself, so a caller that writes into it changes what later
        /// reads of this snapshot return. A null result means the column was DBNull.
        /// </summary>
        public byte[] MediaStream
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_MediaStream;
            }
        }
        public string Filename
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_Filename;
            }
        }
        /// <summary>
        /// Guid.Empty here means the IDProjectContent column was DBNull.
        /// </summary>
        public Guid IDProjectContent
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDProjectContent;
            }
        }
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
    #endregion ProjectSharedMediaHistory class
}
