// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ModelDimensionAttributeTableStepHistory : HistoryBase
	{
		private Guid m_ID;
		private int m_Ordinal;
		private Guid m_IDModelDimensionAttributTable;
		private Guid m_IDProjectCommand;
		private string m_MDXCube;
		private string m_MDXDimension;
		private string m_MDXHierarchy;
		private string m_MDXProperty;
		private string m_MDXAttributeMap;
		/// <summary>
		/// IntValue lets a database null be kept as IntValue.NullValue rather than being folded
		/// into 0, which is what happens to Ordinal.
		/// </summary>
		private IntValue m_MDXElementSource;

		internal ModelDimensionAttributeTableStepHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Fills all ten fields from one row. DBNull text columns become null strings, a DBNull
		/// Ordinal becomes 0, and a DBNull MDXElementSource becomes IntValue.NullValue. Guid
		/// columns go to DWConvertion.ToGuid as they are. Example: an MDXElementSource of 3 is
		/// stored as new IntValue(3, false).
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
			// The column lookup uses the name IDModelDimensionAttributTable exactly as written, so
			// the row must carry a column of that name or the indexer throws.
			m_IDModelDimensionAttributTable = DWConvertion.ToGuid(dr["IDModelDimensionAttributTable"]);
			m_IDProjectCommand = DWConvertion.ToGuid(dr["IDProjectCommand"]);
			m_MDXCube = dr["MDXCube"] is DBNull ? null : dr["MDXCube"].ToString();
			m_MDXDimension = dr["MDXDimension"] is DBNull ? null : dr["MDXDimension"].ToString();
			m_MDXHierarchy = dr["MDXHierarchy"] is DBNull ? null : dr["MDXHierarchy"].ToString();
			m_MDXProperty = dr["MDXProperty"] is DBNull ? null : dr["MDXProperty"].ToString();
			m_MDXAttributeMap = dr["MDXAttributeMap"] is DBNull ? null : dr["MDXAttributeMap"].ToString();
			m_MDXElementSource = dr["MDXElementSource"] is DBNull ? IntValue.NullValue : new IntValue(Convert.ToInt32(dr["MDXElementSource"]), false);
		}

		/// <summary>
		/// As with every property here, the getter calls GetMembers first while Loaded is false,
		/// then returns the field copied by RefreshMember.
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

		public int Ordinal
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Ordinal;
			}
		}

		public Guid IDModelDimensionAttributTable
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelDimensionAttributTable;
			}
		}

		public Guid IDProjectCommand
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectCommand;
			}
		}

		public string MDXCube
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_MDXCube;
			}
		}

		public string MDXDimension
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_MDXDimension;
			}
		}

		public string MDXHierarchy
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_MDXHierarchy;
			}
		}

		public string MDXProperty
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_MDXProperty;
			}
		}

		public string MDXAttributeMap
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_MDXAttributeMap;
			}
		}

		/// <summary>
		/// Returns IntValue.NullValue when the stored column was null, so callers can tell a
		/// missing source from a stored number.
		/// </summary>
		public IntValue MDXElementSource
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_MDXElementSource;
			}
		}
	}
}
