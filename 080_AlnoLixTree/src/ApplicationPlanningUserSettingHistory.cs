/*
 * Holds one history snapshot of a user setting row. RefreshMember copies the row's columns into
 * private fields, and each public property first calls the inherited GetMembers whenever Loaded is
 * false, then returns its field.
 */
using System;

namespace AlnoLix.Tree
{
	#region History 

	public class ApplicationPlanningUserSettingHistory : HistoryBase
	{
		internal ApplicationPlanningUserSettingHistory(DataObjectBase Parent)	: base(Parent) 
		{
		}

		private System.Guid m_ID;
		private System.Guid m_IDProjectOrModel;
		private System.Guid m_IDAuthorizationObject;
		private System.Guid m_IDSetting;
		private string m_Value;

		/// <summary>
		/// All five named columns must exist in the row's table, or the DataRow indexer throws; ID,
		/// IDProjectOrModel and IDSetting are converted with no DBNull check.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr) 
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// A DBNull IDAuthorizationObject is stored as Guid.Empty, so callers test for
			// Guid.Empty rather than null.
			if(!(dr["IDAuthorizationObject"] is System.DBNull))
			{
				m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			}
			else
			{
				m_IDAuthorizationObject = Guid.Empty;
			}
			m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
			// A DBNull Value becomes null; any other value is cast directly to string, so a
			// non-text column throws InvalidCastException.
			if(!(dr["Value"] is System.DBNull))
			{
				m_Value = (string)dr["Value"];
			}
			else
			{
				m_Value = null;
			}
		}

		/// <summary>
		/// returns ProjectOrModelUserSetting.ID 
		/// </summary>
		public System.Guid ID 
		{
			get 
			{
				if (!this.Loaded)
				{
					GetMembers();
				}					
				return m_ID;
			}
		}

		/// <summary>
		/// returns ProjectOrModelUserSetting.IDProjectOrModel 
		/// </summary>
		public System.Guid IDProjectOrModel 
		{
			get 
			{
				if (!this.Loaded)
				{
					GetMembers();
				}					
				return m_IDProjectOrModel;
			}
		}

		/// <summary>
		/// returns ProjectOrModelUserSetting.IDAuthorizationObject 
		/// </summary>
		public System.Guid IDAuthorizationObject 
		{
			get 
			{
				if (!this.Loaded)
				{
					GetMembers();
				}					
				return m_IDAuthorizationObject;
			}
		}

		/// <summary>
		/// returns ProjectOrModelUserSetting.IDSetting 
		/// </summary>
		public System.Guid IDSetting 
		{
			get 
			{
				if (!this.Loaded)
				{
					GetMembers();
				}					
				return m_IDSetting;
			}
		}

		/// <summary>
		/// returns ProjectOrModelUserSetting.Value 
		/// </summary>
		public string Value 
		{
			get 
			{
				if (!this.Loaded)
				{
					GetMembers();
				}					
				return m_Value;
			}
		}
	}

	#endregion History
}
