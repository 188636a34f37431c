// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds one historical ProjectRole row; its private fields are set only by RefreshMember, and
	/// every getter calls GetMembers first while Loaded is false.
	/// </summary>
	public class ProjectRoleHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private string m_Name;
		private string m_Description;
		private DoubleValue m_ChildOrder;

		internal ProjectRoleHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// Name and Description become null, not an empty string, when the column holds DBNull.
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			m_ChildOrder = dr["ChildOrder"] is DBNull ? DoubleValue.NullValue : new DoubleValue(Convert.ToDouble(dr["ChildOrder"]), false);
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

		public Guid IDProjectOrModel
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectOrModel;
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

		public DoubleValue ChildOrder
		{
			get
			{
				// The same lazy step runs here: the load happens before m_ChildOrder is read.
				if (!Loaded)
					GetMembers();
				return m_ChildOrder;
			}
		}
	}
}
