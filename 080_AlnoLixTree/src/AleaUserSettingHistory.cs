using System;
using System.Data;
using AlnoLix.Dto;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Short description of AleaUserSettingHistory
	/// </summary>
	public class AleaUserSettingHistory : HistoryBase
	{


		#region Member variables
		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDSetting;
		private string m_Value;
		#endregion

		#region Construction methods

		internal AleaUserSettingHistory(DataObjectBase Parent):base(Parent)
		{
		}

		/// <summary>
		/// Refresh the business logic member from datarow.
		/// </summary>
		/// <param name="dr">Datarow that will be used to refresh the member.</param> 
		internal override void RefreshMember(DataRow dr)
		{
			// Column names must match the history row exactly, or the indexer on the DataRow
			// throws.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// A database null here becomes Guid.Empty, so Guid.Empty means that no authorization
			// object is set.
			if (!(dr["IDAuthorizationObject"] is System.DBNull))
				m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			else
				m_IDAuthorizationObject = Guid.Empty;
			m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
			// A database null becomes a null string, not an empty one.
			if (!(dr["Value"] is System.DBNull))
				m_Value = (string)dr["Value"];
			else
				m_Value = null;

		}
		#endregion
		#region Properties
			/// <summary>
			/// Property for the member variable ID
			/// </summary>
			public Guid ID
			{
				// Every getter loads the members lazily on first access while Loaded is false.
				get{ if (!Loaded) GetMembers();return m_ID;			}
					
			}
			/// <summary>
			/// Property for the member variable IDProjectOrModel
			/// </summary>
			public Guid IDProjectOrModel
			{
				get{ if (!Loaded) GetMembers();return m_IDProjectOrModel;			}
					
			}
			/// <summary>
			/// Property for the member variable IDAuthorizationObject
			/// </summary>
			public Guid IDAuthorizationObject
			{
				get{ if (!Loaded) GetMembers();return m_IDAuthorizationObject;			}
					
			}
			/// <summary>
			/// Property for the member variable IDSetting
			/// </summary>
			public Guid IDSetting
			{
				get{ if (!Loaded) GetMembers();return m_IDSetting;			}
					
			}
			/// <summary>
			/// Property for the member variable Value
			/// </summary>
			public string Value
			{
				get{ if (!Loaded) GetMembers();return m_Value;			}
					
			}
		#endregion

	}
}
