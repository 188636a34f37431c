/*
 * Holds a read-only copy of a model cube's stored values for one history version. RefreshMember
 * fills the fields from a DataRow. Each getter calls GetMembers when Loaded is false and then
 * returns its field. There are no setters, so values change only through RefreshMember.
 */
using System;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.SSOAuthentication;

namespace AlnoLix.Tree 
{
	public class ModelCubeHistory : AlnoLix.Tree.HistoryBase
	{ 
		#region construction/destruction
		internal ModelCubeHistory(DataObjectBase Parent): base(Parent)
		{}
		#endregion
	  
  		#region Protected & Private Attributes
		private System.Guid m_ID; 
		private System.Guid m_IDModel; 
		private System.String m_Name; 
		private System.String m_Description; 
		private System.Boolean m_UseZeroOut; 
		private System.Boolean m_UseAleaProtocol; 
		private System.Boolean m_UseAleaTableRight; 
		private System.Boolean m_IsAleaDAC; 
		private System.Boolean m_FactFill; 
		#endregion

		#region Methods
		/// <summary>
		/// ID and IDModel are converted from the raw column objects. Name is cast directly, so a
		/// DBNull name throws InvalidCastException, while a DBNull Description becomes null.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]); 
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]); 
			m_Name = (System.String)dr["Name"]; 
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (System.String)dr["Description"];
			}
			else 
			{
				m_Description = null;
			}
			m_UseZeroOut = DWConvertion.ToBoolean(dr["UseZeroOut"]); 
			m_UseAleaProtocol = DWConvertion.ToBoolean(dr["UseAleaProtocol"]); 
			m_UseAleaTableRight = DWConvertion.ToBoolean(dr["UseAleaTableRight"]); 
			m_IsAleaDAC = DWConvertion.ToBoolean(dr["IsAleaDAC"]); 
			m_FactFill = DWConvertion.ToBoolean(dr["FactFill"]); 
		}
		#endregion

		#region Access methods

		#region Properties

		public System.Guid ID 
		{ 
		  // Each getter repeats this check, so the first property read on an unloaded history
		  // calls GetMembers, and reads after that use the stored fields.
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_ID; 
			} 
		} 
		public System.Guid IDModel 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_IDModel; 
			} 
		} 
		public System.String Name 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_Name; 
			} 
		} 
		public System.String Description 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_Description; 
			} 
		} 
		public System.Boolean UseZeroOut 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_UseZeroOut; 
			} 
		} 
		public System.Boolean UseAleaProtocol 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_UseAleaProtocol; 
			} 
		} 
		public System.Boolean UseAleaTableRight 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_UseAleaTableRight; 
			} 
		} 
		public System.Boolean IsAleaDAC 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_IsAleaDAC; 
			} 
		} 
		public System.Boolean FactFill 
		{ 
		  get 
		  { 
				if (!this.Loaded) 
				{ 
				 this.GetMembers(); 
				} 
				return m_FactFill; 
			} 
		} 
		#endregion
		#endregion
	}
}
