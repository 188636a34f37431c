using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.DataCompress;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Represents the historic version of a "DatabaseProviderDataType" object.
    /// </summary>
    ///
    public class DatabaseProviderDataTypeHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDDatabaseProvider;
        private string m_Name;
        private string m_Description;
        private string m_NativeTypeName;
        private int m_DefaultWidth;
        private int m_DefaultPrecision;
        private string m_SQLDefinition;

        internal DatabaseProviderDataTypeHistory(DataObjectBase Parent) :
            base(Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            // Every column except Description is cast or converted directly, so a DBNull in any of
            // them throws during the refresh.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDDatabaseProvider = DWConvertion.ToGuid(dr["IDDatabaseProvider"]);
            m_Name = ((string)(dr["Name"]));
            if (!(dr["Description"] is DBNull))
            {
                m_Description = ((string)(dr["Description"]));
            }
            else
            {
                m_Description = null;
            }
            m_NativeTypeName = ((string)(dr["NativeTypeName"]));
            m_DefaultWidth = Convert.ToInt32(dr["DefaultWidth"]);
            m_DefaultPrecision = Convert.ToInt32(dr["DefaultPrecision"]);
            m_SQLDefinition = ((string)(dr["SQLDefinition"]));
        }

        /// <summary>
        /// Property for accessing the 'ID' data member.
        /// </summary>
        ///
        public Guid ID
        {
            get
            {
                // Members load on first access; after that the cached values are returned without
                // another round trip.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }

        /// <summary>
        /// Property for accessing the 'IDDatabaseProvider' data member.
        /// </summary>
        ///
        public Guid IDDatabaseProvider
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDDatabaseProvider;
            }
        }

        /// <summary>
        /// Property for accessing the 'Name' data member.
        /// </summary>
        ///
        public string Name
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_Name;
            }
        }

        /// <summary>
        /// Property for accessing the 'Description' data member.
        /// </summary>
        ///
        public string Description
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_Description;
            }
        }

        /// <summary>
        /// Property for accessing the 'NativeTypeName' data member.
        /// </summary>
        ///
        public string NativeTypeName
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_NativeTypeName;
            }
        }

        /// <summary>
        /// Property for accessing the 'DefaultWidth' data member.
        /// </summary>
        ///
        public int DefaultWidth
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_DefaultWidth;
            }
        }

        /// <summary>
        /// Property for accessing the 'DefaultPrecision' data member.
        /// </summary>
        ///
        public int DefaultPrecision
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_DefaultPrecision;
            }
        }

        /// <summary>
        /// Property for accessing the 'SQLDefinition' data member.
        /// </summary>
        ///
        public string SQLDefinition
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_SQLDefinition;
            }
        }
    }
}
