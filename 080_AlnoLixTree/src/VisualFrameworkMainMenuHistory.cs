using System;
using System.Data;
using System.Data.Common;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI.Alerts;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ServerFunctions;

namespace AlnoLix.Tree
{
	/// <summary>
	///The VisualFrameworkMainMenu is a member of the object collection .
	///It is HistoryEND object of VisualFrameworkMainMenu   
	///<br/>
	///<br/>
	///This object should not be created directly from the object-model! If nessesary it can be created by the factory class!
	///</summary>
	public class VisualFrameworkMainMenuHistory : HistoryBase
	{
		//Identification members
		/// <summary>
		/// This field holds the value of the id attribute
		/// </summary>
		private Guid m_ID;
		//Normal member variables
		/// <summary>
		/// This field holds the value of the idVisualFramework attribute
		/// </summary>
		private Guid m_IDVisualFramework;
		/// <summary>
		/// This field holds the value of the idVisualFrameworkMenu attribute
		/// </summary>
		private Guid m_IDVisualFrameworkMenu;
		/// <summary>
		/// Built by the factory with only a stamp. The id fields are filled lazily through
		/// GetMembers.
		/// </summary>
		internal VisualFrameworkMainMenuHistory(DataObjectBase Parent) : base(Parent)
		{ }
		/// <summary>
		/// This method refresh all information about the  
		/// Data refreshed as a result of these actions is: id  idVisualFramework  idVisualFrameworkMenu  
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			//Refreshing members-variables
			//Data refreshed as a result of these actions is: id        idVisualFramework        idVisualFrameworkMenu        
			{
				// Each column is read by name, and a missing column makes the indexer throw.
				this.m_ID = DWConvertion.ToGuid(dr["ID"]);
				this.m_IDVisualFramework = DWConvertion.ToGuid(dr["IDVisualFramework"]);
				this.m_IDVisualFrameworkMenu = DWConvertion.ToGuid(dr["IDVisualFrameworkMenu"]);
			}
		}
		/// <summary>
		/// This method returns the value of the iD attribute 
		/// </summary>
		public Guid ID
		{
			get
			{
				// The first read of any property loads all three ids at once.
				if (this.Loaded == false)
				{
					this.GetMembers();
				}
				return this.m_ID;
			}
		}
		/// <summary>
		/// This method returns the value of the idVisualFramework attribute 
		/// </summary>
		public Guid IDVisualFramework
		{
			get
			{
				if (this.Loaded == false)
				{
					this.GetMembers();
				}
				return this.m_IDVisualFramework;
			}
		}
		/// <summary>
		/// This method returns the value of the idVisualFrameworkMenu attribute 
		/// </summary>
		public Guid IDVisualFrameworkMenu
		{
			get
			{
				if (this.Loaded == false)
				{
					this.GetMembers();
				}
				return this.m_IDVisualFrameworkMenu;
			}
		}
	}
}
