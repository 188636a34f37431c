// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class VisualFrameworkActionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDVisualFrameworkSubSystem;
		private int m_Action;
		private string m_Description;
		private string m_Name;

		internal VisualFrameworkActionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// A DBNull Action becomes 0, and a DBNull Description or Name becomes null. Both ID
		/// columns go through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDVisualFrameworkSubSystem = DWConvertion.ToGuid(dr["IDVisualFrameworkSubSystem"]);
			m_Action = dr["Action"] is DBNull ? 0 : Convert.ToInt32(dr["Action"]);
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
		}

		public Guid ID
		{
			get
			{
				// Every getter here calls GetMembers while Loaded is false, so the first read of
				// any property may trigger the load. Later reads return the stored fields.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDVisualFrameworkSubSystem
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDVisualFrameworkSubSystem;
			}
		}

		public int Action
		{
			get
			{
				// DBNull is stored as 0, so reading 0 does not tell a missing Action apart from a
				// real zero.
				if (!Loaded)
					GetMembers();
				return m_Action;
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

		public string Name
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Name;
			}
		}
	}
}
