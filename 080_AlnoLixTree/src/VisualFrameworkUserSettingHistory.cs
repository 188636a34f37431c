/*
 * Holds one stored version of a user setting: its ID, project-or-model ID, authorization object
 * ID, setting ID and text value. RefreshMember copies these from a data row. Each property calls
 * GetMembers while Loaded is false, so data is fetched on first access and the fields are returned
 * afterwards.
 */
using System;
using System.Data.SqlClient;
using AlnoLix.Tools;
using AlnoLix.Tools.Cryptographics;
using AlnoLix.ServerAPI.Database;


namespace AlnoLix.Tree
{
    #region VisualFrameworkUserSettingHistory
    public class VisualFrameworkUserSettingHistory : HistoryBase
    {
        #region Members

        private System.Guid m_ID;
        private System.Guid m_IDProjectOrModel;
        private System.Guid m_IDAuthorizationObject;
        private System.Guid m_IDSetting;
        private string m_Value;

        #endregion //Members
        #region History specific

        internal VisualFrameworkUserSettingHistory(DataObjectBase Parent) : base(Parent)
        {
        }
        #endregion

        #region DataMembers
        internal override void RefreshMember(System.Data.DataRow dr)
        {

            // ID, IDProjectOrModel and IDSetting are read without a DBNull check;
            // DWConvertion.ToGuid receives the raw column value.
            m_ID = DWConvertion.ToGuid(dr["ID"]); 
            
            m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]); 
            
            
            // A DBNull authorization object becomes Guid.Empty, which cannot be told apart from a
            // stored empty Guid.
            if (dr["IDAuthorizationObject"] is DBNull == false)
            {
                m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]); 
            }
            else
            {
                m_IDAuthorizationObject = System.Guid.Empty ;
            }
            
            m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]); 
            
            
            // A DBNull Value column becomes null rather than an empty string.
            if (dr["Value"] is DBNull == false)
            {
                m_Value = (string)dr["Value"];
            }
            else
            {
                m_Value = null;
            }
        }
        #endregion

        #region Properties

        public System.Guid ID
        {
            get
            {
                // Each getter fetches the record on demand until Loaded is true; after that, it
                // only reads the field.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
        public System.Guid IDProjectOrModel
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDProjectOrModel;
            }
        }
        public System.Guid IDAuthorizationObject
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDAuthorizationObject;
            }
        }
        public System.Guid IDSetting
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDSetting;
            }
        }
        public string Value
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_Value;
            }
        }
        #endregion //Properties



    }
    #endregion //VisualFrameworkUserSettingHistory


}
