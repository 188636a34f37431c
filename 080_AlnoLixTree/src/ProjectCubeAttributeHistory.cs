/*
 * Holds the state of a cube attribute at one historical stamp. RefreshMember copies one history
 * row into private fields. The nullable columns IDCube, CubeName and XMLDefaultView map DBNull to
 * Guid.Empty or null. Each public getter calls the inherited GetMembers when Loaded is false, so
 * the fields are filled on first read and the values are read-only.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;

    using AlnoLix.ServerAPI.Database;
    using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Security.Authorization;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools;

	using Database = AlnoLix.ServerAPI.Database;
	
	/// <summary>
    /// Historical state of a ProjectCubeAttribute at a specific point in time
	/// </summary>
    public class ProjectCubeAttributeHistory : HistoryBase
	{
		// data members
        private System.Guid m_ID = System.Guid.Empty;
		private System.Guid m_IDProjectAlias = System.Guid.Empty;
		private System.Guid m_IDCube = System.Guid.Empty;
		private string m_CubeName = null;
		private System.DateTime m_LastAccess = System.DateTime.MinValue;
		/// <summary>
		/// Has no initializer, so it stays 0 until a row is applied.
		/// </summary>
		private int m_DisplayLevel;
		private bool m_IsListResultCache = false;
        private System.Guid m_IDProjectCacheType = System.Guid.Empty;
		private string m_RefreshDefinition;
		private string m_XMLDefaultView = null;
		private bool m_IsAttributeCache = false;

        internal ProjectCubeAttributeHistory(DataObjectBase Parent)
			: base(Parent)
        {
        }
		
		/// <summary>
		/// sets all the data members
		/// </summary>
		/// <param name="dr">datarow containing the member values</param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
            // ID and IDProjectAlias get no DBNull check, so the row must carry non-null values in
            // these columns.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectAlias = DWConvertion.ToGuid(dr["IDProjectAlias"]);
            // IDCube is optional. A DBNull column becomes Guid.Empty instead of being handed to
            // the converter, so Guid.Empty means "no cube".
            if (!(dr["IDCube"] is System.DBNull))
            {
                m_IDCube = DWConvertion.ToGuid(dr["IDCube"]);
            }
            else
            {
                m_IDCube = System.Guid.Empty;
            }
			if(!(dr["CubeName"] is System.DBNull))
			{
				m_CubeName = (string)dr["CubeName"];
			}
			else
			{
				m_CubeName = null;
			}
			// These direct casts need non-null values of the exact column type. A DBNull value
			// here raises InvalidCastException.
			m_LastAccess = (System.DateTime)dr["LastAccess"];
			// Convert.ToInt32 accepts any numeric column type. For example, a long 3 or a decimal
			// 3.0 both give 3.
			m_DisplayLevel = System.Convert.ToInt32(dr["DisplayLevel"]);
			m_IsListResultCache = DWConvertion.ToBoolean(dr["IsListResultCache"]);
            m_IDProjectCacheType = DWConvertion.ToGuid(dr["IDProjectCacheType"]);
			m_RefreshDefinition = (string)dr["RefreshDefinition"];
			// A missing default view is kept as null, not as an empty string.
			if(!(dr["XMLDefaultView"] is System.DBNull))
			{
				m_XMLDefaultView = (string)dr["XMLDefaultView"];
			}
			else
			{
				m_XMLDefaultView = null;
			}
			m_IsAttributeCache = DWConvertion.ToBoolean(dr["IsAttributeCache"]);
		}
		
        public Guid ID
		{
			get
			{
				// This load-on-first-read check is repeated in every getter below. Reading any one
				// property loads all fields at once.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		
        public Guid IDProjectAlias
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectAlias;
			}
		}
		
		/// <summary>
		/// optional cube reference
		/// </summary>
        public Guid IDCube
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDCube;
			}
		}
		
		public string CubeName
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_CubeName;
			}
		}
		
		public System.DateTime LastAccess
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_LastAccess;
			}
		}
		
		public int DisplayLevel
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_DisplayLevel;
			}
		}
		
		public bool IsListResultCache
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IsListResultCache;
			}
		}
		
        public Guid IDProjectCacheType
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectCacheType;
			}
		}
		
		public string RefreshDefinition
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_RefreshDefinition;
			}
		}
		
		public string XMLDefaultView
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_XMLDefaultView;
			}
		}
		
		public bool IsAttributeCache
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IsAttributeCache;
			}
		}	
    }
}
