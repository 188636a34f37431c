using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only snapshot of one stored parent–child member relation with its weight and ordinal.
	/// </summary>
	public class ModelMemberRelationHistory : HistoryBase
	{
		private System.Guid m_ID;
		private System.Guid m_ParentMember;
		private System.Guid m_ChildMember;
		private double m_Weight;
		private int m_Ordinal;

		internal ModelMemberRelationHistory (DataObjectBase Parent) : base (Parent)
		{
		}
		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_ParentMember = AlnoLix.Tools.DWConvertion.ToGuid(dr["ParentMember"]);
			m_ChildMember = AlnoLix.Tools.DWConvertion.ToGuid(dr["ChildMember"]);
			m_Weight = System.Convert.ToDouble(dr["Weight"]);
			m_Ordinal = System.Convert.ToInt32(dr["Ordinal"]);
		}
		/// <summary>System.Guid: ID of the element </summary>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid ID
		{
			get 
			{
				// The row is loaded on first access only, so later reads return the values already
				// held.
				if (!Loaded)  GetMembers();
				return m_ID;
			}
		}
		//Problem: nullable and not
		/// <summary>System.Guid: Link to the parent member </summary>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid ParentMember
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_ParentMember;
			}
		}
		//Problem: nullable and not
		/// <summary>System.Guid: Link to the child member </summary>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid ChildMember
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_ChildMember;
			}
		}
 		//problem: ReadOnly Property
		/// <summary>System.Double: Weight of the Member </summary>
		public double Weight
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_Weight;
			}
		}
		//Problem: nullable and not
		/// <summary>System.Int32: Ordinal of the member (zero based)</summary>
		public int Ordinal
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_Ordinal;
			}
		}

	}
}
