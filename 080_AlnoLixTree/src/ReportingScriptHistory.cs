using System;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	// --------------------------------------------------

	// --------------------------------------------------
	/// <summary>
	/// Generated class to wrap the History-only member object ReportingScript.
	/// Enables access to archived (history) values as well as history-specific methods.
	/// </summary>
	[Serializable()]
	public class ReportingScriptHistory : HistoryBase 
	{
		// history values
		private Guid m_ID;
		private Guid m_IDReporting;
		private string m_Name;
		private string m_Description;
		private Guid m_IDReportingScriptLanguage;
		private Guid m_IDReportingScriptEvent;
		private string m_Script;

		//constructor
		internal ReportingScriptHistory(DataObjectBase Parent): base (Parent)
		{
		}

		// -------------------------------------
		/// <summary>
		/// Update history object from DataRow.
		/// </summary>
		/// <param name="dr"></param>
		internal override void RefreshMember(DataRow dr)
		{
			// Columns are read through the constant names defined on ReportingScript, so the
			// history row must use the same column names as the live table.
			m_ID = DWConvertion.ToGuid(dr[ReportingScript.MEMBER_ID]);
			m_IDReporting = DWConvertion.ToGuid(dr[ReportingScript.MEMBER_IDREPORTING]);
			// A DBNull name makes this cast throw; only the description and the script are
			// null-checked.
			m_Name = (string)dr[ReportingScript.MEMBER_NAME];
			if (!(dr[ReportingScript.MEMBER_DESCRIPTION] is DBNull)) 
				m_Description = (string)dr[ReportingScript.MEMBER_DESCRIPTION];
			else
				m_Description = null;
			m_IDReportingScriptLanguage = DWConvertion.ToGuid(dr[ReportingScript.MEMBER_IDREPORTINGSCRIPTLANGUAGE]);
			m_IDReportingScriptEvent = DWConvertion.ToGuid(dr[ReportingScript.MEMBER_IDREPORTINGSCRIPTEVENT]);
			if (!(dr[ReportingScript.MEMBER_SCRIPT] is DBNull)) 
				m_Script = (string)dr[ReportingScript.MEMBER_SCRIPT];
			else
				m_Script = null;
		} // RefreshMember
		

		// Properties

		// -------------------------------------
		/// <summary>
		///	Holds data for member object property ID. 
		///	Megaclass object type unique id
		/// </summary>
		public Guid ID
		{
			get 
			{ 
				// Every getter loads the archived row on first use, so reading any property can
				// trigger a query.
				if (!Loaded) GetMembers(); // may have been loaded already
				return m_ID; 
			}
		} // ID


		// -------------------------------------
		/// <summary>
		///	Holds data for member object property IDReporting. 
		///	ID of the reporting class that owns this script
		/// </summary>
		public Guid IDReporting
		{
			get 
			{ 
				if (!Loaded) GetMembers(); // may have been loaded already
				return m_IDReporting; 
			}
		} // IDReporting


		// -------------------------------------
		/// <summary>
		///	Holds data for member object property Name. 
		///	Megaclass object type name
		/// </summary>
		public string Name
		{
			get 
			{ 
				if (!Loaded) GetMembers(); // may have been loaded already
				return m_Name; 
			}
		} // Name


		// -------------------------------------
		/// <summary>
		///	Holds data for member object property Description. 
		///	Megaclass object type description
		/// </summary>
		public string Description
		{
			get 
			{ 
				if (!Loaded) GetMembers(); // may have been loaded already
				return m_Description; 
			}
		} // Description


		// -------------------------------------
		/// <summary>
		///	Holds data for member object property IDReportingScriptLanguage. 
		///	ID of the language of the reporting script.
		/// </summary>
		public Guid IDReportingScriptLanguage
		{
			get 
			{ 
				if (!Loaded) GetMembers(); // may have been loaded already
				return m_IDReportingScriptLanguage; 
			}
		} // IDReportingScriptLanguage


		// -------------------------------------
		/// <summary>
		///	Holds data for member object property IDReportingScriptEvent. 
		///	ID of the reporting script event that fires the script
		/// </summary>
		public Guid IDReportingScriptEvent
		{
			get 
			{ 
				if (!Loaded) GetMembers(); // may have been loaded already
				return m_IDReportingScriptEvent; 
			}
		} // IDReportingScriptEvent


		// -------------------------------------
		/// <summary>
		///	Holds data for member object property Script. 
		///	reporting script 
		/// </summary>
		public string Script
		{
			get 
			{ 
				if (!Loaded) GetMembers(); // may have been loaded already
				return m_Script; 
			}
		} // Script

	} // ReportingScriptHistory
} // namespace AlnoLix.Tree
