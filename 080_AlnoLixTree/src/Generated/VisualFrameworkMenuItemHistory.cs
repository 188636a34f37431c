// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only snapshot of one row. Its fields are written only by RefreshMember. Every getter
	/// first calls the base GetMembers when Loaded is false, so reading any property can trigger
	/// that load. There are no setters, so callers cannot change the values.
	/// </summary>
	public class VisualFrameworkMenuItemHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDVisualFrameworkMenu;
		private Guid m_IDParentMenuItem;
		private DoubleValue m_ChildOrder;
		private bool m_IsSeparator;
		private Guid m_IDProjectSharedString;
		private Guid m_IDProjectSharedStringShortCut;
		private int m_Identifier;
		private string m_Description;
		private Guid m_IDSharedMediaIcon;

		internal VisualFrameworkMenuItemHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Copies each column of the row into its field. Non-Guid columns that may be DBNull get
		/// explicit fallbacks: ChildOrder becomes DoubleValue.NullValue, IsSeparator becomes false,
		/// Identifier becomes 0 and Description becomes null. Guid columns go through
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDVisualFrameworkMenu = DWConvertion.ToGuid(dr["IDVisualFrameworkMenu"]);
			m_IDParentMenuItem = DWConvertion.ToGuid(dr["IDParentMenuItem"]);
			m_ChildOrder = dr["ChildOrder"] is DBNull ? DoubleValue.NullValue : new DoubleValue(Convert.ToDouble(dr["ChildOrder"]), false);
			m_IsSeparator = dr["IsSeparator"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsSeparator"]);
			m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
			m_IDProjectSharedStringShortCut = DWConvertion.ToGuid(dr["IDProjectSharedStringShortCut"]);
			// Because DBNull maps to 0, a stored 0 and a missing Identifier read back the same.
			m_Identifier = dr["Identifier"] is DBNull ? 0 : Convert.ToInt32(dr["Identifier"]);
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			m_IDSharedMediaIcon = DWConvertion.ToGuid(dr["IDSharedMediaIcon"]);
		}

		public Guid ID
		{
			get
			{
				// Lazy load. The same check comes before the return in every getter of this class.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDVisualFrameworkMenu
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDVisualFrameworkMenu;
			}
		}

		public Guid IDParentMenuItem
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDParentMenuItem;
			}
		}

		public DoubleValue ChildOrder
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ChildOrder;
			}
		}

		public bool IsSeparator
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IsSeparator;
			}
		}

		public Guid IDProjectSharedString
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectSharedString;
			}
		}

		public Guid IDProjectSharedStringShortCut
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectSharedStringShortCut;
			}
		}

		public int Identifier
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Identifier;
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

		public Guid IDSharedMediaIcon
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDSharedMediaIcon;
			}
		}
	}
}
