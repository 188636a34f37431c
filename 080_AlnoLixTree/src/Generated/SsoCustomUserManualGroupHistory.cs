// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds the three Guid columns of a history row, filled by RefreshMember and read through
	/// getters that load on demand.
	/// </summary>
	public class SsoCustomUserManualGroupHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDCustomUser;
		private Guid m_IDManualGroup;

		internal SsoCustomUserManualGroupHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDCustomUser = DWConvertion.ToGuid(dr["IDCustomUser"]);
			m_IDManualGroup = DWConvertion.ToGuid(dr["IDManualGroup"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter calls GetMembers while Loaded is false, and only then returns its
				// stored field.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDCustomUser
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDCustomUser;
			}
		}

		public Guid IDManualGroup
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDManualGroup;
			}
		}
	}
}
