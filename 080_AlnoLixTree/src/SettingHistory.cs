/*
 * Holds one historical snapshot of a setting record. RefreshMember copies the columns of a data
 * row into private fields, turning DBNull into Guid.Empty for optional ids and null for optional
 * text. The public properties are read-only, and each one calls the inherited GetMembers first
 * whenever the inherited Loaded flag is false. How GetMembers fills the fields is left to
 * HistoryBase.
 */
using System;
using AlnoLix.Tools;


namespace AlnoLix.Tree
{
    /// <summary>
    ///     Description for History - auto-generated file
    /// </summary>
    public class SettingHistory : HistoryBase
    {
        #region Private fields
        
        /// <summary>
        /// Identity and reference ids of the setting at the time of this snapshot;
        /// m_IDParentSetting and m_IDXMLDefinition use Guid.Empty to mean the column was DBNull.
        /// </summary>
        private System.Guid m_ID;
        private System.Guid m_IDParentSetting;
        private System.Guid m_IDSettingType;
        private System.Guid m_IDSettingDataType;
        private System.Guid m_IDSettingAuthenticationLevel;
        /// <summary>
        /// Optional text columns hold null rather than an empty string when the row had DBNull, so
        /// "" and null stay distinct.
        /// </summary>
        private string m_Name;
        private string m_Description;
        private string m_DefaultValue;
        private string m_FromVersion;
        private string m_ToVersion;
        private string m_XMLDefinition;
        private System.Guid m_IDXMLDefinition;    

        #endregion Private fields

        /// <summary>
        /// Internal, so history objects are only built inside this assembly; the parent object is
        /// handed straight to HistoryBase.
        /// </summary>
        internal SettingHistory(DataObjectBase Parent) : base(Parent) {}

        internal override void RefreshMember(System.Data.DataRow dr)
        {

            // ID, the three type and level ids, and Name are read without a DBNull check, so the
            // row must supply them; a DBNull in Name makes the string cast throw
            // InvalidCastException.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            // A setting with no parent comes back as Guid.Empty instead of failing the Guid
            // conversion on DBNull.
            if (!(dr["IDParentSetting"] is System.DBNull))
            {
                m_IDParentSetting = DWConvertion.ToGuid(dr["IDParentSetting"]);
            }
            else
            {
                m_IDParentSetting = System.Guid.Empty;
            }
            m_IDSettingType = DWConvertion.ToGuid(dr["IDSettingType"]);
            m_IDSettingDataType = DWConvertion.ToGuid(dr["IDSettingDataType"]);
            m_IDSettingAuthenticationLevel = DWConvertion.ToGuid(dr["IDSettingAuthenticationLevel"]);
            m_Name = (string)dr["Name"];
            // Each nullable text column below follows the same pattern: test for DBNull first,
            // because casting DBNull to string would throw.
            if (!(dr["Description"] is System.DBNull))
            {
                m_Description = (string)dr["Description"];
            }
            else
            {
                m_Description = null;
            }
            if (!(dr["DefaultValue"] is System.DBNull))
            {
                m_DefaultValue = (string)dr["DefaultValue"];
            }
            else
            {
                m_DefaultValue = null;
            }
            if (!(dr["FromVersion"] is System.DBNull))
            {
                m_FromVersion = (string)dr["FromVersion"];
            }
            else
            {
                m_FromVersion = null;
            }
            if (!(dr["ToVersion"] is System.DBNull))
            {
                m_ToVersion = (string)dr["ToVersion"];
            }
            else
            {
                m_ToVersion = null;
            }
            if (!(dr["XMLDefinition"] is System.DBNull))
            {
                m_XMLDefinition = (string)dr["XMLDefinition"];
            }
            else
            {
                m_XMLDefinition = null;
            }
            // IDXMLDefinition is an optional Guid, mapped to Guid.Empty like IDParentSetting.
            if (!(dr["IDXMLDefinition"] is System.DBNull))
            {
                m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
            }
            else
            {
                m_IDXMLDefinition = Guid.Empty;
            }

        }

        #region Public methods and properties
        
        /// <summary>
        /// Identification
        /// </summary>
        public System.Guid ID
        {		
            get
            {
                // Every getter repeats this check, so whichever property is read first triggers
                // GetMembers; when Loaded is already true, the stored field is returned without
                // reloading.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
    
        /// <summary>
        /// ParentSetting
        /// </summary>
        public System.Guid IDParentSetting
        {		
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDParentSetting;
            }
        }
    
        /// <summary>
        /// SettingType
        /// </summary>
        public System.Guid IDSettingType
        {		
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDSettingType;
            }
        }
    
        /// <summary>
        /// SettingDataType
        /// </summary>
        public System.Guid IDSettingDataType
        {		
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDSettingDataType;
            }
        }
    
        /// <summary>
        /// SettingAuthenticationLevel
        /// </summary>
        public System.Guid IDSettingAuthenticationLevel
        {		
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDSettingAuthenticationLevel;
            }
        }
    
        /// <summary>
        /// Name
        /// </summary>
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
        /// Description
        /// </summary>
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
        /// DefaultValue
        /// </summary>
        public string DefaultValue
        {		
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_DefaultValue;
            }
        }
    
        /// <summary>
        /// FromVersion
        /// </summary>
        public string FromVersion
        {		
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_FromVersion;
            }
        }
    
        /// <summary>
        /// ToVersion
        /// </summary>
        public string ToVersion
        {		
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ToVersion;
            }
        }
    
        /// <summary>
        /// XMLDefinition
        /// </summary>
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
    
        /// <summary>
        /// IDXMLDefinition
        /// </summary>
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
        #endregion Public methods and properties

    }
}
