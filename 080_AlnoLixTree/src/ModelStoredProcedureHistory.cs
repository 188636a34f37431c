/*
 * Read-only history record of a model stored procedure, filled from one data row by RefreshMember.
 * Each public getter first checks the inherited Loaded flag and calls the inherited GetMembers
 * when it is false, then returns the stored field, so values are fetched lazily on first read.
 */
using System;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.SSO;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>ModelStoredProcedureHistory history class</summary>
	public class ModelStoredProcedureHistory : HistoryBase
	{
		private System.Guid m_ID;
		public System.Guid ID 
		{ 
			get 
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			} 
		} 			

		private System.Guid m_IDModel; // is FixedReferenceWrapper private (FixedReferenceOrVariableID)

		public System.Guid IDModel
		{
			get
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_IDModel;
			}
		}		
		private string m_Name;
		public string Name 
		{ 
			get 
			{ 
				if(!Loaded)
				{
					GetMembers();
				}
				return m_Name; 
			} 
		} 			
		private string m_Description;
		public string Description 
		{ 
			get 
			{ 
				if(!Loaded)
				{
					GetMembers();
				}
				return m_Description; 
			} 
		} 			
		private System.Guid m_IDStatement; // is FixedReferenceWrapper private (FixedReferenceOrVariableID)

		public System.Guid IDStatement
		{
			get
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_IDStatement;
			}
		}		
		private System.Guid m_IDProtocolStatement; // is FixedReferenceWrapper private (FixedReferenceOrVariableID)

		public System.Guid IDProtocolStatement
		{
			get
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_IDProtocolStatement;
			}
		}		

		internal ModelStoredProcedureHistory(DataObjectBase Parent) : base(Parent) 
		{
		}

		/// <summary>
		/// ID, IDModel and Name are read without a DBNull check, so the row must carry values
		/// there; a DBNull Name makes the string cast throw. Description becomes null, and
		/// IDStatement and IDProtocolStatement become Guid.Empty, when their columns are DBNull.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			m_Name = (string) dr["Name"];
			if(!(dr["Description"] is System.DBNull)){ m_Description = (string) dr["Description"];} else  { m_Description=null;};
			if(!(dr["IDStatement"] is System.DBNull)){ m_IDStatement = DWConvertion.ToGuid(dr["IDStatement"]);} else  { m_IDStatement = System.Guid.Empty;};
			if(!(dr["IDProtocolStatement"] is System.DBNull)){ m_IDProtocolStatement = DWConvertion.ToGuid(dr["IDProtocolStatement"]);} else  { m_IDProtocolStatement = System.Guid.Empty;};
		}
	}
}
