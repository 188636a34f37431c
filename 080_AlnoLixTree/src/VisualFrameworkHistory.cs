/*
 * Read-only history entry for a visual framework, filled from a data row by RefreshMember. Every
 * getter first calls GetMembers while Loaded is false, so values are fetched on the first read and
 * then served from the fields.
 */
using System;

namespace AlnoLix.Tree
{
	using Torvodex.Diagnostic.Logs;
	using AlnoLix.Tools;
	public class VisualFrameworkHistory : HistoryBase
	{
		
		#region Member Variables

		Guid m_IDProject;
		Guid m_ID;
		string m_Name;
		string m_Description;
		Guid m_IDProjectSharedString;
		#endregion

		#region Constructors

		internal VisualFrameworkHistory(DataObjectBase Parent) : base(Parent)
		{
			// Constructor
		}

		#endregion
		
		#region Member Functions

		/// <summary>
		/// Name is cast straight to string, so a DBNull there throws. Description becomes null and
		/// IDProjectSharedString becomes Guid.Empty when their columns are DBNull.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (string)dr["Name"];
			
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			
			if (!(dr["IDProjectSharedString"] is System.DBNull))
			{
				m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
			}
			else
			{
				m_IDProjectSharedString = Guid.Empty;
			}
			
		}
		public Guid IDProject
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProject;
			}
		}
		public Guid ID
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		public string Name
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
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
					GetMembers();
				}
				return m_Description;
			}
		}
		public Guid IDProjectSharedString
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectSharedString;
			}
		}
		
		#endregion
	}
}
