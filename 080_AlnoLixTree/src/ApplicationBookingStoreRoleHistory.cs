using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Read-only history snapshot of a booking-store role; each getter loads the values on first
    /// access through GetMembers.
    /// </summary>
    public class ApplicationBookingStoreRoleHistory : HistoryBase
    {
   		// declare private attributes
   		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private string m_Name;
		private string m_Description;
		private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);

		internal ApplicationBookingStoreRoleHistory(DataObjectBase Parent) : base(Parent) {}
	    
		/// <summary>
		/// Setting private attributes to data values
		/// </summary><param name="dr">Data Result returned from queries</param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// Name is cast directly, so a DBNull value in that column throws InvalidCastException.
			m_Name = (string) dr["Name"];

		        // No ToUpper here, because user input is not changed.
			if (!(dr["Description"] is DBNull))
				m_Description = (string) dr["Description"];
			else m_Description = null;
			// A null ChildOrder in the database is kept as a null DoubleValue rather than a
			// number.
			if (!(dr["ChildOrder"] is DBNull))
				m_ChildOrder.Value = Convert.ToDouble(dr["ChildOrder"]);
			else m_ChildOrder.SetNull();
		}
		
		/// <summary>
		/// get property for ID
		/// </summary>
		public Guid ID
		{ 
			get
			{
				// Every getter triggers the load while Loaded is false, so the first property read
				// reaches the database.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		/// <summary>
		/// get property for IDProjectOrModel
		/// </summary>
		public Guid IDProjectOrModel
		{ 
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectOrModel;
			}
		}

		/// <summary>
		/// get property for Name
		/// </summary>
		public string Name
		{ 
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Name;
			}
		}

		/// <summary>
		/// get property for Description
		/// </summary>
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
		/// get property for ChildOrder
		/// </summary>
		public DoubleValue ChildOrder
		{ 
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ChildOrder;
			}
		}

	}
}
