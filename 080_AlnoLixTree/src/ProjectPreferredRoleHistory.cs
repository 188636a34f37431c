/*
 * Read-only history snapshot of a preferred-role record, holding four Guids taken from a data row.
 * RefreshMember fills the fields. Each getter calls the inherited GetMembers first while Loaded is
 * false, so values are fetched on first read.
 */
namespace AlnoLix.Tree
{
    using System;
    
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.ServerAPI;
    using AlnoLix.Tools;


    public  class ProjectPreferredRoleHistory : HistoryBase 
    {
        
		
		/// <summary>
		/// Fields are set only by RefreshMember and read back through the matching getters.
		/// </summary>
		private System.Guid m_ID;
		
		private System.Guid m_IDProjectOrModel;
		
		private System.Guid m_IDAuthorizationObject;
		
		private System.Guid m_IDRole;



        internal ProjectPreferredRoleHistory(DataObjectBase Parent) : 
            base(Parent)
        {
        }
        internal override void RefreshMember(System.Data.DataRow dr)
        {

			// Each column is converted with DWConvertion.ToGuid; none is checked for DBNull here,
			// unlike the user-setting history.
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectOrModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			this.m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			this.m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRole"]);

        }

        
        public System.Guid ID
        {
            get
            {
                // Loads lazily through the inherited GetMembers; once Loaded is true, the stored
                // field is returned without a fetch.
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
		
        public System.Guid IDRole
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDRole;
            }
        }
    }
}
