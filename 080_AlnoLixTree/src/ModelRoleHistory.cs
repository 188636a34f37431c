using System;
using System.Data;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.XML;
using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	// Description: Historycol object

	/// <summary>
	/// This is the History class for ModelRole.
	/// </summary>
	public class ModelRoleHistory : HistoryBase
	{
		#region " Class Fields "

		/// <summary>
		/// Storage of the ID member value
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// Storage of the IDProjectOrModel member value
		/// </summary>
		private Guid m_IDProjectOrModel;
		/// <summary>
		/// Storage of the Name member value
		/// </summary>
		private string m_Name;
		/// <summary>
		/// Storage of the Description member value
		/// </summary>
		private string m_Description;
		/// <summary>
		/// Storage of the ChildOrder member value
		/// </summary>
		private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);

		#endregion // End Class Fields

		#region " Constructors "
		/// <summary>
		/// Constructor to use when the history object is created thru DataObject
		/// </summary>
		/// <param name="Parent">The parent object.</param>
		
		internal ModelRoleHistory (DataObjectBase Parent) :
			base (Parent)
		{
		}
		#endregion till here

		#region " MemberHandlers "

		/// <summary>
		/// Copies one history row into the fields; Name is cast directly and must not be DBNull,
		/// and the other nullable columns map to null or a null DoubleValue.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			m_Name = (string) dr["Name"];
			if (! (dr["Description"] is DBNull))
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			if (! (dr["ChildOrder"] is DBNull))
			{
				m_ChildOrder.Value = Convert.ToDouble(dr["ChildOrder"]);
			}
			else
			{
				m_ChildOrder.SetNull();
			}		
		}

		#endregion // end members

		#region " Interface methods"

		/// <summary>
		/// Returns Gets the ID value
		/// </summary>
		public Guid ID
		{
			get
			{
				// History rows are fetched on first access to any property, not when the object is
				// built.
				if (! Loaded) GetMembers();
				return m_ID;
			}
		}		
		/// <summary>
		/// Returns Gets the IDProjectOrModel value
		/// </summary>
		public Guid IDProjectOrModel
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_IDProjectOrModel;
			}
		}		
		/// <summary>
		/// Returns Gets the Name value
		/// </summary>
		public string Name
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_Name;
			}
		}		
		/// <summary>
		/// Returns Gets the Description value
		/// </summary>
		public string Description
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_Description;
			}
		}		
		/// <summary>
		/// Returns Gets the ChildOrder value
		/// </summary>
		public DoubleValue ChildOrder
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_ChildOrder;
			}
		}		
 
		#endregion // end Interface
	}
}
