/*
 * Holds one historical snapshot of a record pairing a visual framework action id with a visual
 * framework menu item id. RefreshMember converts the ID, IDVisualFrameworkAction and
 * IDVisualFrameworkMenuItem columns through DWConvertion.ToGuid. Each getter calls GetMembers
 * first while Loaded is false, so the values are filled on demand.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Resource;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for VisualFrameworkMenuItemActionHistory.
	/// </summary>
	public class VisualFrameworkMenuItemActionHistory: HistoryBase
	{
		#region ctor and Init

		internal VisualFrameworkMenuItemActionHistory(DataObjectBase Parent):base(Parent)
		{
		}


		#endregion

		#region Properties

		internal override  void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDVisualFrameworkAction = DWConvertion.ToGuid(dr["IDVisualFrameworkAction"]);
			m_IDVisualFrameworkMenuItem = DWConvertion.ToGuid(dr["IDVisualFrameworkMenuItem"]);
		}

		#region Members
		
		private Guid m_ID;
		
		private Guid m_IDVisualFrameworkAction;
		
		private Guid m_IDVisualFrameworkMenuItem;
		


		#endregion

		#region Properties





		/// <summary>
		/// Every getter checks Loaded, so the first read of any property triggers GetMembers before
		/// the field is returned.
		/// </summary>
		public  System.Guid ID
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_ID;
			}
		}

		public  System.Guid IDVisualFrameworkAction
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_IDVisualFrameworkAction;
			}
		}

		public  System.Guid IDVisualFrameworkMenuItem
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_IDVisualFrameworkMenuItem;
			}
		}
		

		#endregion

		#endregion
	}
}
