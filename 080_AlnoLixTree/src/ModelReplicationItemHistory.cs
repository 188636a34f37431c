using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// History orm object for 'ModelReplicationItemHistory' Model
	/// </summary>
	public class ModelReplicationItemHistory:HistoryBase
	{

	 	#region Internal Members

	 	private System.Guid m_ID;
	 	internal ModelReplicationItemHistory(DataObjectBase Parent):base(Parent)
	 	{
	 	}

		/// <summary>
		/// Copies one history row into the fields; the ID columns go through DWConvertion.ToGuid,
		/// and only Description and Operation accept DBNull, which leaves them null.
		/// </summary>
		internal override void RefreshMember(DataRow dr) 
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDModelReplication = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModelReplication"]);
			m_IDReplicationItemType = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDReplicationItemType"]);
			// A DBNull Name makes this cast throw, so the whole refresh fails.
			m_Name = (string) dr["Name"];
			if(!(dr["Description"] is DBNull)) {m_Description = (string) dr["Description"];}
			else { m_Description = null;}
			// Convert.ToInt32 throws on DBNull, so the row must carry an Ordinal.
			m_Ordinal = System.Convert.ToInt32(dr["Ordinal"]);
			if(!(dr["Operation"] is DBNull)) {m_Operation = (string) dr["Operation"];}
			else { m_Operation = null;}
		}
	 	#endregion
	 	#region Internal Member Set/Get

		/// <summary> Get the value for ID </summary>
		public System.Guid ID
		{
	 		get
	 		{
		 		// Every getter loads the members on first access, so reading any one property
		 		// fills all of them.
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_ID;
			}
		}

	 	private System.Guid m_IDModelReplication;

		/// <summary> Get the value for IDModelReplication </summary>
		public System.Guid IDModelReplication
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_IDModelReplication;
			}
		}

	 	private System.Guid m_IDReplicationItemType;

		/// <summary> Get the value for IDReplicationItemType </summary>
		public System.Guid IDReplicationItemType
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_IDReplicationItemType;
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

	 	private int m_Ordinal;

		/// <summary> Get the value for Ordinal </summary>
		public int  Ordinal
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_Ordinal;
			}
		}

	 	private string m_Operation;

		/// <summary> Get the value for Operation </summary>
		public string  Operation
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_Operation;
			}
		}

		#endregion
	}


} // AlnoLix.Tree
