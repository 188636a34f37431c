/*
 * Holds one stored version of an application planning role as read from a history row.
 * RefreshMember copies the ID, IDProjectOrModel, Name, Description and ChildOrder columns into
 * fields. Each public property first calls the base GetMembers while Loaded is false, so reading
 * any property before loading triggers that call.
 */
using System;
using AlnoLix.Tools;
using AlnoLix.Tree;
using ServerAPI = AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
	public class ApplicationPlanningRoleHistory : AlnoLix.Tree.HistoryBase
	{
        #region Methods
        /// <summary>
        /// Name is cast straight to string, which throws InvalidCastException if the column holds
        /// DBNull. Description and ChildOrder are checked for DBNull and fall back to a null
        /// marker.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr["ID"]);
            this.m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
            this.m_Name = (string)dr["Name"];
            if (!(dr["Description"] is System.DBNull))
            {
                this.m_Description = ((string)dr["Description"]);
            }
            else
            {
                this.m_Description = null;
            }
            if (!(dr["ChildOrder"] is System.DBNull))
            {
                this.m_ChildOrder.Value = System.Convert.ToDouble(dr["ChildOrder"]);
            }
            else
            {
                // ChildOrder is one DoubleValue updated in place, so a null column marks that same
                // object null instead of replacing it.
                this.m_ChildOrder.SetNull();
            }
        }
        #endregion // Methods
        
        #region Members
        private System.Guid m_ID;
        public System.Guid ID{get { if(!Loaded) GetMembers() ; return m_ID ; }}
        private System.Guid m_IDProjectOrModel;
        public System.Guid IDProjectOrModel{get { if(!Loaded) GetMembers() ; return m_IDProjectOrModel ; }}
        private System.String m_Name; 
        public System.String Name{get { if(!Loaded) GetMembers() ; return m_Name ; }}
        private System.String m_Description; 
        public System.String Description{get { if(!Loaded) GetMembers() ; return m_Description ; }}
        private AlnoLix.Tree.DoubleValue m_ChildOrder = new AlnoLix.Tree.DoubleValue(AlnoLix.Tree.DoubleValue.DefaultValue,false);
        public AlnoLix.Tree.DoubleValue ChildOrder{get { if(!Loaded) GetMembers() ; return m_ChildOrder ; }}
        #endregion // Members
		
		#region Constructors
		internal ApplicationPlanningRoleHistory(DataObjectBase Parent) 
			: base(Parent)
		{
		}
		#endregion
	}
}
