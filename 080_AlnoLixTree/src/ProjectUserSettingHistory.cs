/*
 * Read-only history record of a per-user project setting: four Guids and an optional string value
 * taken from a data row. RefreshMember fills the fields and maps database nulls to empty values.
 * Each getter calls the inherited GetMembers first while Loaded is false.
 */
namespace AlnoLix.Tree
{
    using System;
    
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.ServerAPI;
    using AlnoLix.Tools;


    public  class ProjectUserSettingHistory : HistoryBase 
    {
        
		
		private System.Guid m_ID;
		
		private System.Guid m_IDProjectOrModel;
		
		private System.Guid m_IDAuthorizationObject;
		
		private System.Guid m_IDSetting;
		
		/// <summary>
		/// Setting text from the row; null when the column holds DBNull.
		/// </summary>
		private string m_Value;



        internal ProjectUserSettingHistory(DataObjectBase Parent) : 
            base(Parent)
        {
        }
        internal override void RefreshMember(System.Data.DataRow dr)
        {

			// ID, IDProjectOrModel and IDSetting are converted without a DBNull check, unlike the
			// two optional columns.
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectOrModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// A DBNull authorization object becomes Guid.Empty, so callers cannot tell it apart
			// from an empty Guid stored in the row.
			if (!(dr["IDAuthorizationObject"] is System.DBNull))
			{
				this.m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			}
			else
			{
				this.m_IDAuthorizationObject = System.Guid.Empty;
			}

			this.m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
			// The value is cast straight to string, so the column must hold text or DBNull.
			if (!(dr["Value"] is System.DBNull))
			{
				this.m_Value = (string)dr["Value"];
			}
			else
			{
				this.m_Value = null;
			}

        }

        
        public System.Guid ID
        {
            get
            {
                // Loads through the inherited GetMembers on first read; once Loaded is true, the
                // field is returned as is.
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
    }
}
