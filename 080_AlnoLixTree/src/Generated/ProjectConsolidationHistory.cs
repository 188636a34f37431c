// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Exposes the stored columns of one history row through read-only properties; nothing in this
	/// class writes the values back.
	/// </summary>
	public class ProjectConsolidationHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProject;
		private Guid m_IDApplicationBookingStore;
		private string m_Name;
		private string m_Description;
		private Guid m_IDProjectNameSharedString;
		private string m_XML;
		private Guid m_IDXMLObjectDefinition;

		internal ProjectConsolidationHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Copies one history row into the fields. Text columns that hold DBNull become null, and
		/// the Guid columns go through DWConvertion.ToGuid. Each column named here must exist in
		/// the row, or the DataRow indexer throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			m_IDApplicationBookingStore = DWConvertion.ToGuid(dr["IDApplicationBookingStore"]);
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			m_IDProjectNameSharedString = DWConvertion.ToGuid(dr["IDProjectNameSharedString"]);
			m_XML = dr["XML"] is DBNull ? null : dr["XML"].ToString();
			m_IDXMLObjectDefinition = DWConvertion.ToGuid(dr["IDXMLObjectDefinition"]);
		}

		public Guid ID
		{
			get
			{
				// While Loaded is false, GetMembers runs before the field is returned, so the
				// field is not read before that call. Every property below repeats the same check.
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

		public Guid IDApplicationBookingStore
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDApplicationBookingStore;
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

		public Guid IDProjectNameSharedString
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectNameSharedString;
			}
		}

		public string XML
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_XML;
			}
		}

		public Guid IDXMLObjectDefinition
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDXMLObjectDefinition;
			}
		}
	}
}
