using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// History of AlnoLix.Tree.AleaRole
	/// </summary>
    public class AleaRoleHistory : HistoryBase
	{
		#region Properties

		private System.Guid m_ID;
		private System.Guid m_IDProjectOrModel;
		private string m_Name;
		private string m_Description;
		/// <summary>
		/// ChildOrder uses a value wrapper that starts as not-null with the default value until a
		/// row sets or nulls it.
		/// </summary>
		private AlnoLix.Tree.DoubleValue m_ChildOrder = new AlnoLix.Tree.DoubleValue(AlnoLix.Tree.DoubleValue.DefaultValue, false);


		#endregion

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Parent">The parent DataObjectBase of this object</param>
        internal AleaRoleHistory(DataObjectBase Parent)
			: base(Parent)
		{
		}
		#endregion

		#region Property access

        /// <summary>
		/// This method has to be redefined by all the historic Object.
		/// It is used to refresh the Object member variable with the database information stored into
		/// a row.
		/// </summary>
		/// <param name="dr">Row use to refresh the object</param>
        internal override void RefreshMember(DataRow dr)
		{
			m_ID =  DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel =  DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// The direct cast throws on DBNull, so Name must always be present, unlike Description
			// and ChildOrder.
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description=null; 
			}
			if (!(dr["ChildOrder"] is System.DBNull))
			{
				// The wrapper is updated in place, so references obtained before a refresh see the
				// new value.
				m_ChildOrder.Value =  System.Convert.ToDouble(dr["ChildOrder"]);
			}
			else
			{
				m_ChildOrder.SetNull();
			}
		}

		#region Public Properties


		/// <summary>
		/// Gets a System.Guid encapsulating the column ID in the databse
		/// </summary>
		public System.Guid ID
		{
			get
			{
				// The first property read loads all fields from the row, so any getter may trigger
				// a database read.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}

		/// <summary>
		/// Gets a System.Guid encapsulating the column IDProjectOrModel in the databse
		/// </summary>
		public System.Guid IDProjectOrModel
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectOrModel;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Name in the databse
		/// </summary>
		public string Name
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Description in the databse
		/// </summary>
		public string Description
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}

		/// <summary>
		/// Gets a DoubleValue encapsulating the column ChildOrder in the databse
		/// </summary>
		public AlnoLix.Tree.DoubleValue ChildOrder
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ChildOrder;
			}
		}
		#endregion     

		#endregion
	}
}
