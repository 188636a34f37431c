using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only snapshot of one stored version of a model table; every getter loads the row on
	/// first use.
	/// </summary>
	public class ModelTableHistory : HistoryBase
	{
		private System.Guid m_ID;
		private System.Guid m_IDModel;
		private System.Guid m_IDDatabaseProvider;
		private string m_Name;
		private string m_Description;
		private string m_Classification;

		internal ModelTableHistory (DataObjectBase Parent) : base (Parent)
		{
		}
		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Name is cast directly, so a DBNull name throws, while Description and Classification
			// become null when the column holds DBNull.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModel"]);
			m_IDDatabaseProvider = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDDatabaseProvider"]);
			m_Name = (string)dr["Name"];
			if(!(dr["Description"] is DBNull)) m_Description = (string)dr["Description"];
			else m_Description=null; 
			if(!(dr["Classification"] is DBNull)) m_Classification = (string) dr["Classification"];
			else m_Classification=null; 
		}
		/// <summary>System.Guid: ID of the element </summary>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid ID
		{
			get 
			{
				// Each getter checks Loaded, so whichever property is read first triggers the
				// load.
				if (!Loaded)  GetMembers();
				return m_ID;
			}
		}
		//Problem: nullable and not
		/// <summary>System.Guid: ID of the element </summary>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid IDModel
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_IDModel;
			}
		}
		//Problem: nullable and not
		/// <summary>System.Guid: ID of the element </summary>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid IDDatabaseProvider
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_IDDatabaseProvider;
			}
		}
		//Problem: nullable and not
		/// <summary>System.String: Name </summary>
		public string Name
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_Name;
			}
		}
		/// <summary>System.String: Description </summary>
		public string Description
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_Description;
			}
		}
		/// <summary>System.String: Classification </summary>
		public string Classification
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_Classification;
			}
		}

	}
}
