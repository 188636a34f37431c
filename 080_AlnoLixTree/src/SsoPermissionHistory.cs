/*
 * Holds one stored version of a permission record: its ID, Name, Description, XMLDefinition and
 * IDXMLDefinition. RefreshMember copies these values from a data row. Each property first calls
 * GetMembers while Loaded is false, so a value is read from storage on first access and served
 * from the fields afterwards.
 */
using System;
using System.Data.SqlClient;
using AlnoLix.Tools;
using AlnoLix.Tools.Cryptographics;
using AlnoLix.ServerAPI.Database;
using System.Runtime.CompilerServices;

namespace AlnoLix.Tree
{
    #region SsoPermissionHistory
    public class SsoPermissionHistory : HistoryBase
    {
        #region Members

        /// <summary>
        /// The backing fields are filled only by RefreshMember.
        /// </summary>
        private System.Guid m_ID;
        private string m_Name;
        private string m_Description;
        private string m_XMLDefinition;
        private System.Guid m_IDXMLDefinition;

        #endregion //Members
        #region History specific

        internal SsoPermissionHistory(DataObjectBase Parent) : base(Parent)
        {
        }
        #endregion

        #region DataMembers
        internal override void RefreshMember(System.Data.DataRow dr)
        {

            // ID and Name are read without a DBNull check, so a null Name in the row makes the
            // string cast throw.
            m_ID = DWConvertion.ToGuid(dr["ID"]); 
            
            
            m_Name = (string)dr["Name"];
            
            
            // Nullable text columns become null when the row holds DBNull.
            if (dr["Description"] is DBNull == false)
            {
                m_Description = (string)dr["Description"];
            }
            else
            {
                m_Description = null;
            }
            
            
            if (dr["XMLDefinition"] is DBNull == false)
            {
                m_XMLDefinition = (string)dr["XMLDefinition"];
            }
            else
            {
                m_XMLDefinition = null;
            }
            
            if (dr["IDXMLDefinition"] is DBNull == false)
            {
                m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]); 
            }
            else
            {
                // A DBNull IDXMLDefinition becomes Guid.Empty, so a caller cannot tell a null
                // column from a stored empty Guid.
                m_IDXMLDefinition = System.Guid.Empty ;
            }
        }
        #endregion

        #region Properties

        public System.Guid ID
        {
            get
            {
                // Each getter loads on demand while Loaded is false; after loading it just returns
                // the field.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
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
        public string XMLDefinition
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_XMLDefinition;
            }
        }
        public System.Guid IDXMLDefinition
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDXMLDefinition;
            }
        }
        #endregion //Properties



    }
    #endregion //SsoPermissionHistory


}
