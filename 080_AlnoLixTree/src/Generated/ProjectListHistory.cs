// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// A snapshot of one stored version of a project list; the fields have no setters and are
	/// written only by RefreshMember from a DataRow.
	/// </summary>
	public class ProjectListHistory : HistoryBase
	{
		private Guid m_ID;
		private string m_Name;
		private Guid m_ProjectListTypeID;
		private Guid m_IDProject;

		internal ProjectListHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// The row must have all four named columns; a DBNull Name becomes null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_ProjectListTypeID = DWConvertion.ToGuid(dr["ProjectListTypeID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter calls GetMembers while Loaded is false, so the first read of any
				// property may start a load.
				if (!Loaded)
					GetMembers();
				return m_ID;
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

		public Guid ProjectListTypeID
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ProjectListTypeID;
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
	}
}
