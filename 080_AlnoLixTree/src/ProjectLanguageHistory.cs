/*
 * Holds one stored version of a project language: its ID, owning project, name, description,
 * culture and value text. RefreshMember copies these from a data row, and each read-only property
 * calls the inherited GetMembers first while Loaded is false, so values come back only after the
 * base class reports them loaded.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Objet qui contient les versions d'un ProjectLanguage 
	/// </summary>
	public class ProjectLanguageHistory : HistoryBase
	{
	    #region Filds definition

		private Guid m_ID;
		private Guid m_IDProject;
		private string m_Name;
		private string m_Description;
		private string m_Culture;
		private string m_Value;

        #endregion Filds definition

        #region Constructor

        internal ProjectLanguageHistory(DataObjectBase Parent) : base(Parent)
		{
		}

        #endregion Constructor

        #region Refreshing

        internal override void RefreshMember(DataRow dr)
		{			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is DBNull))
			m_Description = (string)dr["Description"];
			else
				m_Description = null;
			// Name and Culture are cast without a DBNull check, so the row must supply both; only
			// Description and Value may be DBNull, and they then become null.
			m_Culture = (string)dr["Culture"];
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

		public Guid IDProject
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDProject;
			}
		}

		public string  Name
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Name;
			}
		}

		public string  Description
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Description;
			}
		}

		public string  Culture
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Culture;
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
