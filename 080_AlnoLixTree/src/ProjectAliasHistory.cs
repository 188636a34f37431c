/*
 * Holds one historical snapshot of a project alias. RefreshMember copies the row's ID, project and
 * data-source keys, name, description, database name and old name into private fields. Each public
 * getter first calls the inherited GetMembers whenever Loaded is false, then returns its field.
 * The type offers no setters, so the values change only through RefreshMember.
 */
using System;
using System.Data;

using AlnoLix.ServerAPI;

namespace AlnoLix.Tree {
	///**************************************************************************
	/// <summary>
	///   Data object stamp class for the <see cref="ProjectAlias"/> class.
	/// </summary>
	/// <list type="table">
	///	  <listheader>
	///	     <term></term>
	/// 	 <description></description>
	///	  </listheader>
	///   <item>
	///     <term>File</term>
	/// 	<description>ProjectAliasHistory.cs</description>
	///   </item>
	///   <item>
	///     <term>Classes</term>
	/// 	<description><see cref="ProjectAliasHistory"/></description>
	///   </item>
	/// </list>
	///*************************************************************************/
	public class ProjectAliasHistory : HistoryBase
	{
		/// <summary>
		/// Filled only by RefreshMember; until then the Guids stay Guid.Empty and the strings stay
		/// null.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDProject;
		private Guid m_IDProjectDataSource;
		private string m_Name;
		private string m_Description;
		private string m_DatabaseName;
		private string m_OldName;

		///*********************************************************************
		/// <summary>
		/// For internal use. Constructor. See <see cref="HistoryBase"/>
		/// </summary>
		///*********************************************************************
		internal ProjectAliasHistory (DataObjectBase Parent)
		  : base (Parent)
		{
		}

		///*********************************************************************
		/// <summary>
		/// Implementing the virtual method in <see cref="HistoryBase"/>.
		/// Reads the property values from the data row.
		/// </summary>
		///*********************************************************************
		internal override void RefreshMember (DataRow dr)
		{
		  m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
		  m_IDProject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProject"]);
		  m_IDProjectDataSource = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectDataSource"]);
		  // Name is cast with no DBNull check, so the row must hold a non-null Name or the cast
		  // throws InvalidCastException.
		  m_Name = (string) dr["Name"];
		  // Description, DatabaseName and OldName may be DBNull in the row; each becomes null
		  // rather than an empty string.
		  if (dr["Description"] is System.DBNull)
		    m_Description = null;
		  else
		    m_Description = (string) dr["Description"];
		  
		  if (dr["DatabaseName"] is System.DBNull)
		    m_DatabaseName = null;
		  else
		    m_DatabaseName = (string) dr["DatabaseName"];
		  
		  if (dr["OldName"] is System.DBNull)
		    m_OldName = null;
		  else
		    m_OldName = (string) dr["OldName"];
		}
		
		public Guid ID
		{
			get
			{
				// Every getter repeats this Loaded check, so reading any property may run
				// GetMembers on the base class before the field is returned.
				if (!Loaded)
				{
				  GetMembers ();
				}
        
				return m_ID;
			}
		}
		
		public Guid IDProject
		{
			get
			{
				if (!Loaded)
				{
				  GetMembers ();
				}
        
				return m_IDProject;
			}
		}
		
		public Guid IDProjectDataSource
		{
			get
			{
				if (!Loaded)
				{
				  GetMembers ();
				}
        
				return m_IDProjectDataSource;
			}
		}
		
		public string Name
		{
			get
			{
				if (!Loaded)
				{
				  GetMembers ();
				}
        
				return m_Name;
			}
		}
		
		public string Description
		{
			get
			{
				if (!Loaded)
				{
				  GetMembers ();
				}
        
				return m_Description;
			}
		}
		
		public string DatabaseName
		{
			get
			{
				if (!Loaded)
				{
				  GetMembers ();
				}
        
				return m_DatabaseName;
			}
		}
		
		public string OldName
		{
			get
			{
				if (!Loaded)
				{
				  GetMembers ();
				}
        
				// Null when the row's OldName column held DBNull.
				return m_OldName;
			}
		}

	} // End class
} // End Namespace
