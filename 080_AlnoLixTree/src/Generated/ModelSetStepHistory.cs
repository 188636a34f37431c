// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ModelSetStepHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDModelSet;

		internal ModelSetStepHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Reads only the ID and IDModelSet columns; the fields are private and the class has no
		/// setters, so this method is the only place they change.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelSet = DWConvertion.ToGuid(dr["IDModelSet"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter calls GetMembers first whenever Loaded is false, then returns the
				// field as it stands.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDModelSet
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelSet;
			}
		}
	}
}
