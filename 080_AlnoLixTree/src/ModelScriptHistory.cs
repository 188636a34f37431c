/*
 * Holds one stored version of a model script. RefreshMember copies a data row's ID, model
 * reference, name, description, script text and IsSubMain flag into private fields, which
 * read-only properties return. Each getter calls the inherited GetMembers first while Loaded is
 * false, so fields are read only after the base class reports them loaded.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Objet qui contient les versions d'un ModelScript 
	/// </summary>
	public class ModelScriptHistory : HistoryBase
	{
	    #region Filds definition

		private Guid m_ID;
		private Guid m_IDModel;
		private string m_Name;
		private string m_Description;
		private string m_Script;
		private bool m_IsSubMain;

        #endregion Filds definition

        #region Constructor

        internal ModelScriptHistory(DataObjectBase Parent) : base(Parent)
		{
		}

        #endregion Constructor

        #region Refreshing

        internal override void RefreshMember(DataRow dr)
		{			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is DBNull))
			m_Description = (string)dr["Description"];
			else
				m_Description = null;
			// Description and Script may be DBNull and then become null, while Name is cast
			// directly and throws InvalidCastException on DBNull.
			if (!(dr["Script"] is DBNull))
			m_Script = (string)dr["Script"];
			else
				m_Script = null;
			m_IsSubMain = DWConvertion.ToBoolean(dr["IsSubMain"]);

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

		public Guid IDModel
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDModel;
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

		public string  Script
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Script;
			}
		}

		public bool IsSubMain
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IsSubMain;
			}
		}

        #endregion Getting values
	}
}
