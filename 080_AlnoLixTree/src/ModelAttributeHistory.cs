using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// An actual version of  ModelAttributeHistory. Use this object to display values of releases retrived from history collection.
	/// </summary>
	public class ModelAttributeHistory : HistoryBase
	{
		#region Members
		// Declaration of member variable
		private System.Guid m_ID;
		/// <summary>
		/// Read-only snapshot of one model attribute release; there are no setters and no update
		/// path.
		/// </summary>
		private System.Guid m_IDModel;
		private string m_Name;
		private string m_Description;
		private string m_DefaultValue;
		private bool m_OnlyOffline;
		private bool m_IsNumeric;
		/// <summary>
		/// Starts null-valued, so Length stays null until a row with a non-null Length is read.
		/// </summary>
		private IntValue m_Length = new IntValue(IntValue.DefaultValue,false);
		#endregion

		#region Base Constructor
		internal ModelAttributeHistory(DataObjectBase Parent):base(Parent)
		{
			// Constructor
		}
		#endregion

		#region BaseImplement
		/// <summary>
		/// Database values assignment to members.
		/// Called by Refresh(DataRow dr)
		/// <param name="dr">DataRow contain values</param>
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Name, OnlyOffline and IsNumeric are read without DBNull checks; Name is cast
			// directly and throws on NULL.
			m_ID = dr["ID"].ToGuid();
			m_IDModel = dr["IDModel"].ToGuid();
			m_Name = (string) dr["Name"];
			if(!(dr["Description"] is System.DBNull))
				m_Description = (string) dr["Description"];
			else
				m_Description = null;
			if(!(dr["DefaultValue"] is System.DBNull))
				m_DefaultValue = (string) dr["DefaultValue"];
			else
				m_DefaultValue = null;
			m_OnlyOffline = dr["OnlyOffline"].ToBoolean();
			m_IsNumeric = dr["IsNumeric"].ToBoolean();
			if(!(dr["Length"] is System.DBNull))
				m_Length.Value = System.Convert.ToInt32(dr["Length"]);
			else
				m_Length.SetNull();
		}
		#endregion

		#region Properties
		/// <summary>
		/// Returns ID (Guid)
		/// </summary>
		public System.Guid ID
		{
			get
			{
				// Each getter loads all members on first use, so any property read may hit the
				// database once.
				if(!Loaded)
					// The DWKey objectid
					GetMembers();
				return m_ID;
			}
		}
		
		/// <summary>
		/// IDModel
		/// </summary>
		public System.Guid IDModel
		{
			get
			{
				if(!Loaded)
					GetMembers();
				return m_IDModel;
			}
		}

		/// <summary>
		/// Name
		/// </summary>
		public string Name
		{
			get
			{
				if(!Loaded)
					GetMembers();
				return m_Name;
			}
		}

		/// <summary>
		/// Description
		/// </summary>
		public string Description
		{
			get
			{
				if(!Loaded)
					GetMembers();
				return m_Description;
			}
		}

		/// <summary>
		/// DefaultValue
		/// </summary>
		public string DefaultValue
		{
			get
			{
				if(!Loaded)
					GetMembers();
				return m_DefaultValue;
			}
		}

		/// <summary>
		/// OnlyOffline
		/// </summary>
		public bool OnlyOffline
		{
			get
			{
				if(!Loaded)
					GetMembers();
				return m_OnlyOffline;
			}
		}

		/// <summary>
		/// IsNumeric
		/// </summary>
		public bool IsNumeric
		{
			get
			{
				if(!Loaded)
					GetMembers();
				return m_IsNumeric;
			}
		}

		/// <summary>
		/// Length
		/// </summary>
		public IntValue Length
		{
			get
			{
				if(!Loaded)
					GetMembers();
				return m_Length;
			}
		}
		#endregion
	}
}
