/*
 * Holds one history snapshot of a VisualFrameworkIconSubsystemLink as three Guid fields, filled
 * from a DataRow by RefreshMember and exposed through read-only properties that load the data
 * lazily.
 */
using System;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.DataAccessLayer;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class VisualFrameworkIconSubsystemLinkHistory: HistoryBase
	{
		private System.Guid m_ID;
		private System.Guid m_IDVisualFrameworkSubSystem;
		private System.Guid m_IDVisualFrameworkAction;
		internal VisualFrameworkIconSubsystemLinkHistory(DataObjectBase Parent): base(Parent)
		{
		}
		/// <summary>
		/// Reads the "ID", "IDVisualFrameworkSubSystem" and "IDVisualFrameworkAction" columns; a
		/// row lacking any of them makes the DataRow indexer throw.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDVisualFrameworkSubSystem = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDVisualFrameworkSubSystem"]);
			m_IDVisualFrameworkAction = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDVisualFrameworkAction"]);
		}		
		#region Properties for VisualFrameworkIconSubsystemLink
		public System.Guid ID
		{
			get
			{
				// Until Loaded is true, GetMembers runs first, so the getter never returns the
				// unset default Guid.
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_ID;
			}	
		}		
		public System.Guid IDVisualFrameworkSubSystem
		{
			get
			{
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_IDVisualFrameworkSubSystem;
			}	
		}		
		public System.Guid IDVisualFrameworkAction
		{
			get
			{
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_IDVisualFrameworkAction;
			}	
		}		
		#endregion
	}
}
