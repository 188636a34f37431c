/*
 * Read-only history entry for a visual framework menu. RefreshMember fills the fields from a data
 * row, and each getter calls GetMembers first while Loaded is false.
 */
using System;

namespace AlnoLix.Tree
{
	using Torvodex.Diagnostic.Logs;
	using AlnoLix.Tools;
	public class VisualFrameworkMenuHistory : HistoryBase
	{
		
		#region Member Variables

		Guid m_ID;
		Guid m_IDVisualFramework;
		int m_Identifier;
		string m_Description;
		string m_Name;
		#endregion

		#region Constructors

		internal VisualFrameworkMenuHistory(DataObjectBase Parent) : base(Parent)
		{
			// Constructor
		}

		#endregion
		
		#region Member Functions

		/// <summary>
		/// Identifier goes through Convert.ToInt32, so numeric column types other than int are
		/// accepted. Name is cast directly and throws on DBNull, while a DBNull Description becomes
		/// null.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDVisualFramework = DWConvertion.ToGuid(dr["IDVisualFramework"]);
			m_Identifier = Convert.ToInt32(dr["Identifier"]);
			
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			m_Name = (string)dr["Name"];
			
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
		public Guid IDVisualFramework
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDVisualFramework;
			}
		}
		public int Identifier
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Identifier;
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
		#endregion

	}
}
