/*
 * Holds one stored version of a model application view, copied column by column from a data row in
 * RefreshMember. Getters call the base GetMembers while Loaded is false, then return the cached
 * field.
 */
using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// summary information for ModelApplication ModelApplicationViewHistory
	/// </summary>
	public class ModelApplicationViewHistory : HistoryBase
	{
		#region Internally Used Members
		private Guid m_ID;
		private Guid m_IDModel;
		private String m_Name;
		private String m_Description;
		private Guid m_IDProjectCommand;

		internal ModelApplicationViewHistory(DataObjectBase Parent) : base(Parent)
		{
		}
		#endregion		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModel"]);
			// Name has no DBNull check, so a null value makes the String cast throw
			// InvalidCastException.
			this.m_Name = (String)dr["Name"];
			// Description and IDProjectCommand tolerate DBNull and are stored as null and
			// Guid.Empty, so readers get those values instead of an exception.
			if (!dr["Description"].Equals(DBNull.Value))
			{
				this.m_Description = (String)dr["Description"];
			}
			else
			{
				this.m_Description = null;
			}
			if (!dr["IDProjectCommand"].Equals(DBNull.Value))
			{
				this.m_IDProjectCommand = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectCommand"]);
			}
			else
			{
				this.m_IDProjectCommand = System.Guid.Empty;
			}
		}

		#region Public Properties
		public System.Guid ID
		{
			get
			{
				// Triggers the base load on first read; afterwards the field is returned directly.
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_ID;
			}
		}
		public System.Guid IDModel
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_IDModel;
			}
		}
		public String Name
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_Name;
			}
		}
		public String Description
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_Description;
			}
		}
		public System.Guid IDProjectCommand
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_IDProjectCommand;
			}
		}
		#endregion
	}
}
