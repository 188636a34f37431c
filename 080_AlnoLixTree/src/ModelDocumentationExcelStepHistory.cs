/*
 * Holds one stored version of an Excel documentation step as read from a history row.
 * RefreshMember copies each column into a field, mapping database nulls to null strings, a
 * null-marked IntValue or Guid.Empty. Every public property calls the base GetMembers first while
 * Loaded is false, so reading a property before loading triggers that call.
 */
using System;
using AlnoLix.Tools;
using AlnoLix.Tree;
using ServerAPI = AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
	public class ModelDocumentationExcelStepHistory : AlnoLix.Tree.HistoryBase
	{
        #region Methods
        /// <summary>
        /// Name is cast straight to string, which throws InvalidCastException on DBNull. ID,
        /// IDModelDocumentationExcel, HasHeader and ConvertToValue pass through DWConvertion with
        /// no DBNull check, while the remaining columns are checked and fall back to a null marker.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr["ID"]);
            this.m_IDModelDocumentationExcel = DWConvertion.ToGuid(dr["IDModelDocumentationExcel"]);
            this.m_Name = (string)dr["Name"];
            if (!(dr["Description"] is System.DBNull))
            {
                this.m_Description = ((string)dr["Description"]);
            }
            else
            {
                this.m_Description = null;
            }
            if (!(dr["Range"] is System.DBNull))
            {
                this.m_Range = ((string)dr["Range"]);
            }
            else
            {
                this.m_Range = null;
            }
            if (!(dr["GroupLevel"] is System.DBNull))
            {
                this.m_GroupLevel.Value = System.Convert.ToInt32(dr["GroupLevel"]);
            }
            else
            {
                // GroupLevel is one IntValue updated in place, so SetNull marks that same object
                // null instead of replacing it.
                this.m_GroupLevel.SetNull();
            }
            if (!(dr["PageBreakLevel"] is System.DBNull))
            {
                this.m_PageBreakLevel = ((string)dr["PageBreakLevel"]);
            }
            else
            {
                this.m_PageBreakLevel = null;
            }
            this.m_HasHeader = DWConvertion.ToBoolean(dr["HasHeader"]);
            this.m_ConvertToValue = DWConvertion.ToBoolean(dr["ConvertToValue"]);
            if (!(dr["IDProjectCommand"] is System.DBNull))
            {
                this.m_IDProjectCommand = DWConvertion.ToGuid(dr["IDProjectCommand"]);
            }
            else
            {
                // A missing command link is stored as Guid.Empty, since a Guid field cannot hold
                // null; callers test for Guid.Empty.
                this.m_IDProjectCommand = System.Guid.Empty;
            }
        }
        #endregion // Methods
        
        #region Members
        private System.Guid m_ID;
        public System.Guid ID{get { if(!Loaded) GetMembers() ; return m_ID ; }}
        private System.Guid m_IDModelDocumentationExcel;
        public System.Guid IDModelDocumentationExcel{get { if(!Loaded) GetMembers() ; return m_IDModelDocumentationExcel ; }}
        private System.String m_Name; 
        public System.String Name{get { if(!Loaded) GetMembers() ; return m_Name ; }}
        private System.String m_Description; 
        public System.String Description{get { if(!Loaded) GetMembers() ; return m_Description ; }}
        private System.String m_Range; 
        public System.String Range{get { if(!Loaded) GetMembers() ; return m_Range ; }}
        private AlnoLix.Tree.IntValue m_GroupLevel = new AlnoLix.Tree.IntValue(AlnoLix.Tree.IntValue.DefaultValue,false);
        public AlnoLix.Tree.IntValue GroupLevel{get { if(!Loaded) GetMembers() ; return m_GroupLevel ; }}
        private System.String m_PageBreakLevel; 
        public System.String PageBreakLevel{get { if(!Loaded) GetMembers() ; return m_PageBreakLevel ; }}
        private System.Boolean m_HasHeader ;
        public System.Boolean HasHeader{get { if(!Loaded) GetMembers() ; return m_HasHeader ; }}
        private System.Boolean m_ConvertToValue ;
        public System.Boolean ConvertToValue{get { if(!Loaded) GetMembers() ; return m_ConvertToValue ; }}
        private System.Guid m_IDProjectCommand;
        public System.Guid IDProjectCommand{get { if(!Loaded) GetMembers() ; return m_IDProjectCommand ; }}
        #endregion // Members
		
		#region Constructors
		internal ModelDocumentationExcelStepHistory(DataObjectBase Parent) 
			: base(Parent)
		{
		}
		#endregion
	}
}
