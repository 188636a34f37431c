/*
 * Holds one stored version of a database provider's fields, which RefreshMember copies from a data
 * row. Each public getter calls the base class's GetMembers while Loaded is false, then returns
 * its field.
 */
using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// summary information for DatabaseProvider DatabaseProviderHistory
	/// </summary>
	public class DatabaseProviderHistory : HistoryBase
	{
		#region Internally Used Members
		private Guid m_ID;
		private String m_Name;
		private String m_Description;
		private bool m_UseODBO;
		private bool m_NTAuthPossible;
		private bool m_IsRDBMS;
		private bool m_IsOLAP;
		private bool m_IsSAP;

		internal DatabaseProviderHistory(DataObjectBase Parent) : base(Parent)
		{
		}
		#endregion		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			// This cast has no DBNull check, so a null Name throws InvalidCastException.
			this.m_Name = (String)dr["Name"];
			// Description is the only nullable text column here; DBNull is stored as null.
			if (!dr["Description"].Equals(DBNull.Value))
			{
				this.m_Description = (String)dr["Description"];
			}
			else
			{
				this.m_Description = null;
			}
			// The five flag columns are converted through DWConvertion.ToBoolean rather than cast
			// directly.
			this.m_UseODBO = AlnoLix.Tools.DWConvertion.ToBoolean(dr["UseODBO"]);
			this.m_NTAuthPossible = AlnoLix.Tools.DWConvertion.ToBoolean(dr["NTAuthPossible"]);
			this.m_IsRDBMS = AlnoLix.Tools.DWConvertion.ToBoolean(dr["IsRDBMS"]);
			this.m_IsOLAP = AlnoLix.Tools.DWConvertion.ToBoolean(dr["IsOLAP"]);
			this.m_IsSAP = AlnoLix.Tools.DWConvertion.ToBoolean(dr["IsSAP"]);
		}

		#region Public Properties
		public System.Guid ID
		{
			get
			{
				// Loads on first access; later reads return the cached field while Loaded stays
				// true.
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_ID;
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
		public bool UseODBO
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_UseODBO;
			}
		}
		public bool NTAuthPossible
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_NTAuthPossible;
			}
		}
		public bool IsRDBMS
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_IsRDBMS;
			}
		}
		public bool IsOLAP
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_IsOLAP;
			}
		}
		public bool IsSAP
		{
			get
			{
				if (!Loaded)
				{
					this.GetMembers();
				}
				return this.m_IsSAP;
			}
		}
		#endregion
	}
}
