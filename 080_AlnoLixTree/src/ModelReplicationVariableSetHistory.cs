/*
 * Holds one historical version of a replication variable set record. RefreshMember copies the
 * row's columns into the fields. Every property first calls GetMembers while Loaded is false and
 * then returns the stored field.
 */
using System;

namespace AlnoLix.Tree
{
	public class ModelReplicationVariableSetHistory : HistoryBase
	{
		private System.Guid m_ID;
		private System.Guid m_IDModel;
		private string m_Name;
		private string m_Description;
		private bool m_UseExternalFile;
		private string m_ExternalFilename;

		internal ModelReplicationVariableSetHistory (DataObjectBase Parent) : base (Parent)
		{
		}
		
		/// <summary>
		/// Name is cast directly, so it must not be DBNull; Description and ExternalFilename turn
		/// DBNull into null. The GUIDs and the boolean go through the DWConvertion helpers.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModel"]);
			m_Name = (string)dr["Name"];
			if(!(dr["Description"] is DBNull)) m_Description = (string)dr["Description"];
			else m_Description=null; 
			m_UseExternalFile = AlnoLix.Tools.DWConvertion.ToBoolean(dr["UseExternalFile"]);
			if(!(dr["ExternalFilename"] is DBNull)) m_ExternalFilename = (string) dr["ExternalFilename"];
			else m_ExternalFilename=null; 
		}
		/// <summary>System.Guid: ID of the element </summary>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid ID
		{
			get 
			{
				// Each getter follows the same pattern: it loads the record if Loaded is false,
				// then returns the cached field.
				if (!Loaded)  GetMembers();
				return m_ID;
			}
		}
		//Problem: nullable and not
		/// <summary>System.Guid: ID of the Model </summary>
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
		//Problem: nullable and not
		/// <summary>System.Boolean: UseExternalFile </summary>
		public bool UseExternalFile
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_UseExternalFile;
			}
		}
		/// <summary>System.String: ExternalFilename </summary>
		public string ExternalFilename
		{
			get 
			{
				if (!Loaded)  GetMembers();
				return m_ExternalFilename;
			}
		}

	}
}
