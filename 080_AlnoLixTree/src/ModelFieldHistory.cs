using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// History orm object for 'ModelFieldHistory' Model
	/// </summary>
	public class ModelFieldHistory:HistoryBase
	{

	 	#region Internal Members

	 	private System.Guid m_ID;
	 	internal ModelFieldHistory(DataObjectBase Parent):base(Parent)
	 	{
	 	}

		/// <summary>
		/// Copies one field-history row; Name and DefaultValue are cast without a DBNull check, and
		/// Width and Precision must not be DBNull.
		/// </summary>
		internal override void RefreshMember(DataRow dr) 
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDTable = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDTable"]);
			m_IDDataType = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDDataType"]);
			m_Name = (string) dr["Name"];
			if(!(dr["Description"] is DBNull)) {m_Description = (string) dr["Description"];}
			else { m_Description = null;}
			// Goes through DWConvertion.ToBoolean, the same conversion the editable objects use
			// for flag columns.
			m_AllowNull = AlnoLix.Tools.DWConvertion.ToBoolean(dr["AllowNull"]);
			m_Mandatory = AlnoLix.Tools.DWConvertion.ToBoolean(dr["Mandatory"]);
			m_DefaultValue = (string) dr["DefaultValue"];
			m_Width = System.Convert.ToInt32(dr["Width"]);
			m_Precision = System.Convert.ToInt32(dr["Precision"]);
		}
	 	#endregion
	 	#region Internal Member Set/Get

		/// <summary> Get the value for ID </summary>
		public System.Guid ID
		{
	 		get
	 		{
		 		// The first read of any property loads every member.
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_ID;
			}
		}

	 	private System.Guid m_IDTable;

		/// <summary> Get the value for IDTable </summary>
		public System.Guid IDTable
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_IDTable;
			}
		}

	 	private System.Guid m_IDDataType;

		/// <summary> Get the value for IDDataType </summary>
		public System.Guid IDDataType
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_IDDataType;
			}
		}

	 	private string m_Name;

		/// <summary> Get the value for Name </summary>
		public string  Name
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_Name;
			}
		}

	 	private string m_Description;

		/// <summary> Get the value for Description </summary>
		public string  Description
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_Description;
			}
		}

	 	private bool m_AllowNull;

		/// <summary> Get the value for AllowNull </summary>
		public bool  AllowNull
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_AllowNull;
			}
		}

	 	private bool m_Mandatory;

		/// <summary> Get the value for Mandatory </summary>
		public bool  Mandatory
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_Mandatory;
			}
		}

	 	private string m_DefaultValue;

		/// <summary> Get the value for DefaultValue </summary>
		public string  DefaultValue
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_DefaultValue;
			}
		}

	 	private int m_Width;

		/// <summary> Get the value for Width </summary>
		public int  Width
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_Width;
			}
		}

	 	private int m_Precision;

		/// <summary> Get the value for Precision </summary>
		public int  Precision
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_Precision;
			}
		}

		#endregion
	}


} // AlnoLix.Tree
