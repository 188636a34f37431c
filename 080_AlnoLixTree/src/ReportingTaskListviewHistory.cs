/*
 * Holds one read-only history snapshot of a reporting task listview row. Its values are filled
 * from a history row, and each getter first calls GetMembers while Loaded is false, so the first
 * read triggers the load.
 */
using System;
using AlnoLix.ServerAPI.History;
using AlnoLix.ServerAPI.History.Interfaces;

namespace AlnoLix.Tree
{
    public class ReportingTaskListviewHistory : HistoryBase
    {
        
        private Guid m_ID;
        private Guid m_IDReportingTaskReport;
        private Int32 m_IDListview;
        private String m_StartUniqueMemberName;
        private String m_StopUniqueMemberName;
        
        internal ReportingTaskListviewHistory(DataObjectBase Parent)
          :  base(Parent)
        {}
        
        /// <summary>
        /// StartUniqueMemberName is cast directly, so that column must not be DBNull; only
        /// StopUniqueMemberName turns DBNull into null. IDListview goes through Convert.ToInt32.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDReportingTaskReport = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDReportingTaskReport"]);
            m_IDListview = Convert.ToInt32(dr["IDListview"]);
            m_StartUniqueMemberName = (String) dr["StartUniqueMemberName"];
            if( !(dr["StopUniqueMemberName"] is System.DBNull) )
                m_StopUniqueMemberName = (String)dr["StopUniqueMemberName"];
            else
                m_StopUniqueMemberName = null;
            
        }
        
        public Guid ID 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_ID;
            }
        }
        
        public Guid IDReportingTaskReport 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_IDReportingTaskReport;
            }
        }
        
        public Int32 IDListview 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_IDListview;
            }
        }
        
        public String StartUniqueMemberName 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_StartUniqueMemberName;
            }
        }
        
        public String StopUniqueMemberName 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_StopUniqueMemberName;
            }
        }
    }


}
