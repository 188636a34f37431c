/*
 * Holds one historical snapshot of a project string hierarchy's column values. RefreshMember
 * copies them from a DataRow into private fields. Each public property first calls GetMembers when
 * Loaded is false and then returns the cached field, so the fields are only read after that load
 * has had its chance to run. Nullable columns reach callers as null strings or Guid.Empty IDs,
 * never as DBNull.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{	
	/// <summary>
	/// A <c>ProjectStringHierarchy</c> object history.
	/// </summary>

	public class ProjectStringHierarchyHistory : HistoryBase 
	{
		/// <summary>
		/// Backing fields filled only by RefreshMember; nothing in this class writes them anywhere
		/// else.
		/// </summary>
		private Guid m_ID;		
		private Guid m_IDProject;
		private string m_Name;
		private string m_Description;
		private string m_XML;
		private Guid m_IDXMLDefinition;		
		private Guid m_IDProjectContent;	
		private int m_ProjectContentState;		
		internal ProjectStringHierarchyHistory(DataObjectBase Parent) : base(Parent)
		{
		}
		
		/// <summary>
		/// The ID, IDProject, Name and ProjectContentState columns are read without a DBNull check,
		/// so the row must carry values for them. A DBNull in Name would fail the string cast, and
		/// one in ProjectContentState would fail Convert.ToInt32.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			m_Name = (string)dr["Name"];
			// Nullable columns map to fixed defaults: DBNull becomes null for the text columns and
			// Guid.Empty for the ID columns. Callers therefore test for null or Guid.Empty rather
			// than DBNull.
			if( !(dr["Description"] is DBNull) )
				m_Description = (string)dr["Description"];
			else 
				m_Description = null;
			if( !(dr["XML"] is DBNull) )
				m_XML = (string)dr["XML"];
			else 
				m_XML = null;
			if( !(dr["IDXMLDefinition"] is DBNull) )
				m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			else 
				m_IDXMLDefinition = Guid.Empty;
			if( !(dr["IDProjectContent"] is DBNull) )
				m_IDProjectContent = DWConvertion.ToGuid(dr["IDProjectContent"]);
			else 
				m_IDProjectContent = Guid.Empty;
			m_ProjectContentState = Convert.ToInt32(dr["ProjectContentState"]);
		}
		
		/// <summary>
		/// Retrieve the ID
		/// </summary>
		public Guid ID
		{
			get 
			{
				// Every getter in this class follows this pattern: it loads on first access when
				// Loaded is false, otherwise it returns the field as already set.
				if ( !Loaded )
					GetMembers();
				return m_ID;
			}
		}
		/// <summary>
		/// Retrieve the IDProject
		/// </summary>
		public Guid IDProject
		{
			get 
			{
				if ( !Loaded )
					GetMembers();
				return m_IDProject;
			}
		}
		/// <summary>
		/// Retrieve the Name
		/// </summary>
		public string Name
		{
			get 
			{
				if ( !Loaded )
					GetMembers();
				return m_Name;
			}
		}
		/// <summary>
		/// Retrieve the Description
		/// </summary>
		public string Description
		{
			get 
			{
				if ( !Loaded )
					GetMembers();
				return m_Description;
			}
		}
		/// <summary>
		/// Retrieve the XML
		/// </summary>
		public string XML
		{
			get 
			{
				if ( !Loaded )
					GetMembers();
				return m_XML;
			}
		}
		/// <summary>
		/// Retrieve the IDXMLDefinition
		/// </summary>
		public Guid IDXMLDefinition
		{
			get 
			{
				if ( !Loaded )
					GetMembers();
				return m_IDXMLDefinition;
			}
		}
		/// <summary>
		/// Retrieve the IDProjectContent
		/// </summary>
		public Guid IDProjectContent
		{
			get 
			{
				if ( !Loaded )
					GetMembers();
				return m_IDProjectContent;
			}
		}
		/// <summary>
		/// Retrieve the ProjectContentState
		/// </summary>
		public int ProjectContentState
		{
			get 
			{
				if ( !Loaded )
					GetMembers();
				return m_ProjectContentState;
			}
		}
						}
}
