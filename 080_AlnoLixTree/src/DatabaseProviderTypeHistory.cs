/*
 * Holds the values of one data row in six private fields. RefreshMember copies them from a
 * DataRow, and each public getter first calls GetMembers when Loaded is false and then returns its
 * stored field.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;

	using AlnoLix.Tools;
	using AlnoLix.Tools.Configuration;
	using AlnoLix.Tools.Log;
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Transaction;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerLibrary;

	/// <summary>
	/// Allow easy access to members of DatabaseProviderTypeHistory via point notation
	/// </summary>
	public class DatabaseProviderTypeHistory : HistoryBase
	{
		internal DatabaseProviderTypeHistory(DataObjectBase Parent) : base(Parent)
		{
		}
		#region Members

		private Guid m_ID;

		private Guid m_IDProject;

		private Guid m_IDDatabaseProvider;

		private string m_Name;

		private string m_Caption;

		private string m_Description;
		#endregion


		#region members connected to the db and indexer

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			
			m_IDDatabaseProvider = DWConvertion.ToGuid(dr["IDDatabaseProvider"]);
			
			// Name and Caption are cast straight from the row, so the row must hold strings in
			// these columns; a DBNull value throws an InvalidCastException.
			m_Name = (string) dr["Name"];
			
			m_Caption = (string) dr["Caption"];

			// Only Description may be DBNull in the row; it is stored as null.
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
		}
		#endregion


		#region Public Methods and Properties

		public Guid ID
		{
			get
			{
				// Every getter uses the same lazy pattern: the first read before loading triggers
				// GetMembers, and later reads return the cached field.
				if (!this.Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		public Guid IDProject
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return m_IDProject;
			}
		}
		public Guid IDDatabaseProvider
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return m_IDDatabaseProvider;
			}
		}
		public string Name
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}
		public string Caption
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return m_Caption;
			}
		}
		public string Description
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}
		#endregion

	
	}
}
