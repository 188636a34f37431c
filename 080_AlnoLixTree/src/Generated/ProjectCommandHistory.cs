// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds one read-only snapshot of a project command, exposed through getters only with no
	/// setters.
	/// </summary>
	public class ProjectCommandHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProject;
		private string m_Name;
		private string m_Description;
		private string m_CommandStatement;
		private bool m_HasResult;
		private Guid m_IDSourceDatabaseProvider;
		private Guid m_IDTargetDatabaseProvider;

		internal ProjectCommandHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Fills all eight fields from one history row. String columns holding DBNull become null,
		/// and a DBNull HasResult becomes false instead of being converted.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			m_CommandStatement = dr["CommandStatement"] is DBNull ? null : dr["CommandStatement"].ToString();
			m_HasResult = dr["HasResult"] is DBNull ? false : DWConvertion.ToBoolean(dr["HasResult"]);
			m_IDSourceDatabaseProvider = DWConvertion.ToGuid(dr["IDSourceDatabaseProvider"]);
			m_IDTargetDatabaseProvider = DWConvertion.ToGuid(dr["IDTargetDatabaseProvider"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter calls GetMembers while Loaded is false, then returns its field. The
				// first read of any property therefore goes through GetMembers before a value
				// comes back.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDProject
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProject;
			}
		}

		public string Name
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Name;
			}
		}

		public string Description
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Description;
			}
		}

		public string CommandStatement
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_CommandStatement;
			}
		}

		public bool HasResult
		{
			get
			{
				// HasResult is false both when the stored column is false and when it is DBNull,
				// so the two cases cannot be told apart here.
				if (!Loaded)
					GetMembers();
				return m_HasResult;
			}
		}

		public Guid IDSourceDatabaseProvider
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDSourceDatabaseProvider;
			}
		}

		public Guid IDTargetDatabaseProvider
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDTargetDatabaseProvider;
			}
		}
	}
}
