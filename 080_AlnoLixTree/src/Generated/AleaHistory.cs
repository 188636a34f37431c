// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Exposes one stored history row's fields; RefreshMember copies them from a DataRow, and each
	/// getter first calls GetMembers while Loaded is false.
	/// </summary>
	public class AleaHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProject;
		private string m_Name;
		private string m_Description;
		private IntValue m_VersionStamp;

		internal AleaHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			// A DBNull Name or Description becomes null rather than an empty string.
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// A DBNull VersionStamp becomes IntValue.NullValue; any other value is converted to
			// int and wrapped in a new IntValue.
			m_VersionStamp = dr["VersionStamp"] is DBNull ? IntValue.NullValue : new IntValue(Convert.ToInt32(dr["VersionStamp"]), false);
		}

		public Guid ID
		{
			get
			{
				// The check runs on every getter, so whichever property is read first triggers the
				// load.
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

		public IntValue VersionStamp
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_VersionStamp;
			}
		}
	}
}
