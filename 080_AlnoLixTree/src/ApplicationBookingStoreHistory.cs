using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Read-only history snapshot of a booking store, loaded lazily like the role history.
    /// </summary>
    public class ApplicationBookingStoreHistory : HistoryBase
    {
   		// declare private attributes
   		private Guid m_ID;
		private Guid m_IDProject;
		private string m_Name;
		private string m_Description;
		private Guid m_IDProjectSharedString;

		internal ApplicationBookingStoreHistory(DataObjectBase Parent) : base(Parent) {}
	    
		/// <summary>
		/// Setting private attributes to data values
		/// </summary><param name="dr">Data Result returned from queries</param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			// Name is cast directly, so a DBNull value in that column throws InvalidCastException.
			m_Name = (string) dr["Name"];

			if (!(dr["Description"] is DBNull))
				m_Description = (string) dr["Description"];
			else m_Description = null;
			// A missing shared string reference becomes Guid.Empty.
			if (!(dr["IDProjectSharedString"] is DBNull))
				m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
			else m_IDProjectSharedString = Guid.Empty;
		}
		
		/// <summary>
		/// get property for ID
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

		/// <summary>
		/// get property for IDProject
		/// </summary>
		public Guid IDProject
		{ 
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProject;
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
		/// get property for IDProjectSharedString
		/// </summary>
		public Guid IDProjectSharedString
		{ 
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectSharedString;
			}
		}

	}
}
