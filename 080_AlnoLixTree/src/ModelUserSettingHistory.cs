/*
 * Holds one stored version of a user setting: its ID, the project or model it belongs to, the
 * authorization object, the setting ID and the text value. RefreshMember copies these from a data
 * row, and the read-only properties return them after calling the inherited GetMembers while
 * Loaded is false.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Objet qui contient les versions d'un ModelUserSetting 
	/// </summary>
	public class ModelUserSettingHistory : HistoryBase
	{
	    #region Filds definition

		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDSetting;
		private string m_Value;

        #endregion Filds definition

        #region Constructor

        internal ModelUserSettingHistory(DataObjectBase Parent) : base(Parent)
		{
		}

        #endregion Constructor

        #region Refreshing

        internal override void RefreshMember(DataRow dr)
		{			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// A missing authorization object is stored as Guid.Empty, so a setting without one is
			// recognised by comparing with Guid.Empty, not null.
			if (!(dr["IDAuthorizationObject"] is DBNull))
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			else
				m_IDAuthorizationObject = Guid.Empty;
			m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
			// A DBNull value becomes null, which stays distinct from an empty string.
			if (!(dr["Value"] is DBNull))
			m_Value = (string)dr["Value"];
			else
				m_Value = null;

		}
        #endregion Refreshing

        #region Getting values

		public Guid ID
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDProjectOrModel
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectOrModel;
			}
		}

		public Guid IDAuthorizationObject
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDAuthorizationObject;
			}
		}

		public Guid IDSetting
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDSetting;
			}
		}

		public string  Value
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Value;
			}
		}

        #endregion Getting values
	}
}
