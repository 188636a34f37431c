/*
 * Read-only history record of a project-task user assignment, holding three Guids read from a data
 * row. RefreshMember sets the fields, and each getter calls the inherited GetMembers first while
 * Loaded is false.
 */
namespace AlnoLix.Tree
{
    using System;
    
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.ServerAPI;
    using AlnoLix.Tools;


    public  class ProjectTaskUserHistory : HistoryBase 
    {
        
		
		/// <summary>
		/// Fields are set by RefreshMember and exposed through the matching getters.
		/// </summary>
		private System.Guid m_ID;
		
		private System.Guid m_IDProjectTask;
		
		private System.Guid m_IDAuthorizationObject;



        internal ProjectTaskUserHistory(DataObjectBase Parent) : 
            base(Parent)
        {
        }
        internal override void RefreshMember(System.Data.DataRow dr)
        {

			// All three columns go through DWConvertion.ToGuid with no DBNull check in this
			// method.
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectTask = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectTask"]);
			this.m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);

        }

        
        public System.Guid ID
        {
            get
            {
                // Fetches through the inherited GetMembers on first access; after Loaded is true,
                // the field is returned directly.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
		
        public System.Guid IDProjectTask
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDProjectTask;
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
    }
}
