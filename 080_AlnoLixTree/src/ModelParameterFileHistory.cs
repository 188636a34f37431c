/*
 * Holds one read-only history row of a model parameter file in seven fields. RefreshMember fills
 * them from a DataRow. Each getter calls GetMembers first whenever Loaded is false, so the row is
 * read on the first access.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree {

	public class ModelParameterFileHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDModel;
		private string m_Name;
		private string m_Description;
		private Guid m_IDProjectCommand;
		private bool m_UseExternalFile;
		private string m_ExternalFilename;
	
		#region HistoryBase Members

		internal ModelParameterFileHistory(DataObjectBase Parent):
			base(Parent)
		{
		}


		/// <summary>
		/// ID and IDModel go straight to ToGuid, and Name is cast directly, so those columns must
		/// not be DBNull. Description and ExternalFilename become null on DBNull, IDProjectCommand
		/// becomes Guid.Empty, and UseExternalFile goes through ToBoolean.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			this.m_Name = (System.String)dr["Name"];
			if (!(dr["Description"] is System.DBNull))
				m_Description = (System.String)dr["Description"];
			else
				m_Description = null;
			if (!(dr["IDProjectCommand"] is System.DBNull))
				m_IDProjectCommand = DWConvertion.ToGuid(dr["IDProjectCommand"]);
			else
				m_IDProjectCommand = Guid.Empty;
			this.m_UseExternalFile = DWConvertion.ToBoolean(dr["UseExternalFile"]);
			if (!(dr["ExternalFilename"] is System.DBNull))
				m_ExternalFilename = (System.String)dr["ExternalFilename"];
			else
				m_ExternalFilename = null;
		}


		#endregion

		#region Member properties
		/// <summary>
		/// Every getter below follows the same pattern: it loads the members on first use and then
		/// returns the field.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();
				return m_ID;
			}
		}
		public System.Guid IDModel
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();
				return m_IDModel;
			}
		}
		public System.String Name
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();
				return m_Name;
			}
		}
		public System.String Description
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();
				return m_Description;
			}
		}
		public System.Guid IDProjectCommand
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();
				return m_IDProjectCommand;
			}
		}
		public System.Boolean UseExternalFile
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();
				return m_UseExternalFile;
			}
		}
		public System.String ExternalFilename
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();
				return m_ExternalFilename;
			}
		}
		#endregion

	}

}
