/*
 * A read-only record of one run of a reporting schedule: when it ran, how long it took, its result
 * type, an optional message and an optional XML result. RefreshMember copies the columns from a
 * data row into private fields. Every getter first calls GetMembers when Loaded is false and then
 * returns its field.
 */
using System;
using AlnoLix.Tools;
using System.Data;
using AlnoLix.ServerAPI.Database;
using System.Data.Common;

namespace AlnoLix.Tree
{                       
	public class ReportingScheduleActivityHistory: HistoryBase
    {
   		private Guid  m_ID;
		private Guid  m_IDReportingSchedule;
		private System.DateTime  m_ExecutionTime;
		private double  m_Duration;
		private Guid  m_IDScheduleResultType;
		private string  m_Message;
		private string  m_XMLResult;
		private Guid  m_IDXMLResultDefinition;


        internal ReportingScheduleActivityHistory(DataObjectBase Parent) : base(Parent)
        {
        }


        internal override void RefreshMember(DataRow dr)
        {
			m_ID  =  DWConvertion.ToGuid(dr["ID"]);
			m_IDReportingSchedule  =  DWConvertion.ToGuid(dr["IDReportingSchedule"]);
			// ExecutionTime and Duration are converted directly, so a DBNull in either column
			// throws.
			m_ExecutionTime  = (DateTime)dr["ExecutionTime"];
			m_Duration  =  Convert.ToDouble(dr["Duration"]);
			m_IDScheduleResultType  =  DWConvertion.ToGuid(dr["IDScheduleResultType"]);
			// Nullable columns map to null strings, or to Guid.Empty for IDXMLResultDefinition.
			if (!(dr["Message"] is DBNull)) 
				m_Message = (string)dr["Message"];
			else
				m_Message = null;
			if (!(dr["XMLResult"] is DBNull)) 
				m_XMLResult = (string)dr["XMLResult"];
			else
				m_XMLResult = null;
			if (!(dr["IDXMLResultDefinition"] is DBNull)) 
				m_IDXMLResultDefinition = DWConvertion.ToGuid(dr["IDXMLResultDefinition"]);
			else
				m_IDXMLResultDefinition = Guid.Empty;

        }


        public Guid ID
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_ID; 
			}
        }

        public Guid IDReportingSchedule
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_IDReportingSchedule; 
			}
        }

        public DateTime ExecutionTime
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_ExecutionTime; 
			}
        }

        public double Duration
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_Duration; 
			}
        }

        public Guid IDScheduleResultType
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_IDScheduleResultType; 
			}
        }

        public string Message
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_Message; 
			}
        }

        public string XMLResult
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_XMLResult; 
			}
        }

        public Guid IDXMLResultDefinition
        {
            get {
				if (!Loaded) GetMembers();
				return this.m_IDXMLResultDefinition; 
			}
        }

	}
}
