// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ModelDimensionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDModel;
		private Guid m_IDDimensionType;
		private string m_Name;
		private string m_Description;
		private bool m_FlatEntry;
		private bool m_UseOffline;
		private Guid m_IDDACCube;

		internal ModelDimensionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Fills eight fields from the row. DBNull Name or Description becomes null, and DBNull
		/// FlatEntry or UseOffline becomes false. The Guid columns go to DWConvertion.ToGuid
		/// without a DBNull check here. A column name missing from the row makes the indexer throw.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			m_IDDimensionType = DWConvertion.ToGuid(dr["IDDimensionType"]);
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			m_FlatEntry = dr["FlatEntry"] is DBNull ? false : DWConvertion.ToBoolean(dr["FlatEntry"]);
			m_UseOffline = dr["UseOffline"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseOffline"]);
			m_IDDACCube = DWConvertion.ToGuid(dr["IDDACCube"]);
		}

		/// <summary>
		/// Each getter here calls GetMembers while Loaded is false, then returns the field filled
		/// by RefreshMember.
		/// </summary>
		public Guid ID
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDModel
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDModel;
			}
		}

		public Guid IDDimensionType
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDDimensionType;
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

		/// <summary>
		/// Reads false both for a stored false and for a null column, because RefreshMember maps
		/// DBNull to false; UseOffline behaves the same way.
		/// </summary>
		public bool FlatEntry
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_FlatEntry;
			}
		}

		public bool UseOffline
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_UseOffline;
			}
		}

		public Guid IDDACCube
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDDACCube;
			}
		}
	}
}
