/*
 * Holds one stored version of a model cube step: its ordinal, owning cube, project command and
 * three MDX text fields, copied from a data row in RefreshMember. Every getter calls the base
 * GetMembers while Loaded is false before returning its field.
 */
using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// summary information for ModelCubeStep ModelCubeStepHistory
	/// </summary>
	public class ModelCubeStepHistory : HistoryBase
	{
		#region Internally Used Members
		private Guid m_ID;
		private int m_Ordinal;
		private Guid m_IDModelCube;
		private Guid m_IDProjectCommand;
		private string m_MDXElementColumnSource;
		private string m_MDXElementRowSource;
		private string m_MDXSlicerMap;

		internal ModelCubeStepHistory(DataObjectBase Parent) : base(Parent)
		{
		}
		#endregion		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			// Convert.ToInt32 throws InvalidCastException when Ordinal is DBNull and
			// OverflowException for a value beyond the int range.
			this.m_Ordinal = System.Convert.ToInt32(dr["Ordinal"]);
			this.m_IDModelCube = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModelCube"]);
			// IDProjectCommand and the three MDX columns are nullable: DBNull becomes Guid.Empty
			// for the id and null for the texts.
			if (!dr["IDProjectCommand"].Equals(DBNull.Value))
			{
				this.m_IDProjectCommand = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectCommand"]);
			}
			else
			{
				this.m_IDProjectCommand = System.Guid.Empty;
			}
			if (!dr["MDXElementColumnSource"].Equals(DBNull.Value))
			{
				this.m_MDXElementColumnSource = (String)dr["MDXElementColumnSource"];
			}
			else
			{
				this.m_MDXElementColumnSource = null;
			}
			if (!dr["MDXElementRowSource"].Equals(DBNull.Value))
			{
				this.m_MDXElementRowSource = (String)dr["MDXElementRowSource"];
			}
			else
			{
				this.m_MDXElementRowSource = null;
			}
			if (!dr["MDXSlicerMap"].Equals(DBNull.Value))
			{
				this.m_MDXSlicerMap = (String)dr["MDXSlicerMap"];
			}
			else
			{
				this.m_MDXSlicerMap = null;
			}
		}

		#region Public Properties
		public System.Guid ID
		{
			get
			{
				// Loads on first access; while Loaded stays true the cached value is returned.
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_ID;
			}
		}
		public Int32 Ordinal
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_Ordinal;
			}
		}
		public System.Guid IDModelCube
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_IDModelCube;
			}
		}
		public System.Guid IDProjectCommand
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_IDProjectCommand;
			}
		}
		public String MDXElementColumnSource
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_MDXElementColumnSource;
			}
		}
		public String MDXElementRowSource
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_MDXElementRowSource;
			}
		}
		public String MDXSlicerMap
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_MDXSlicerMap;
			}
		}
		#endregion
	}
}
