using System;
using System.Collections;
using System.Data;

using Torvodex.Common.Tools;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Language;

namespace AlnoLix.Tree
{
	// ****************************************************************************
	//	Class VisualFrameworkRoleSettingHistory
	// ****************************************************************************
	public class VisualFrameworkRoleSettingHistory : HistoryBase
	{
		/// <summary>
		/// Read-only history snapshot of a role setting. Its values load on first property access.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDSetting;
		private String m_Value;
		
		internal VisualFrameworkRoleSettingHistory(DataObjectBase Parent) : base(Parent) { }
		
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[VisualFrameworkRoleSetting.MEMBER_ID]);
			m_IDRole = DWConvertion.ToGuid(dr[VisualFrameworkRoleSetting.MEMBER_IDROLE]);
			m_IDSetting = DWConvertion.ToGuid(dr[VisualFrameworkRoleSetting.MEMBER_IDSETTING]);
			// A DBNull value becomes null, not an empty string.
			if (!(dr[VisualFrameworkRoleSetting.MEMBER_VALUE] is System.DBNull))
				m_Value = (String)dr[VisualFrameworkRoleSetting.MEMBER_VALUE];
			else
				m_Value = null;
		}
		public Guid ID
		{
			get
			{
				if (!Loaded) GetMembers ();
				return m_ID;
			}
		}
		public Guid IDRole
		{
			get
			{
				if (!Loaded) GetMembers ();
				return m_IDRole;
			}
		}
		public Guid IDSetting
		{
			get
			{
				if (!Loaded) GetMembers ();
				return m_IDSetting;
			}
		}
		public String Value
		{
			get
			{
				if (!Loaded) GetMembers ();
				return m_Value;
			}
		}
	}
	
	/// <summary>
	/// History versions keyed by StampVersion. Members are loaded once from the database through
	/// Init.
	/// </summary>
	public class VisualFrameworkRoleSettingHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		
		internal VisualFrameworkRoleSettingHistories()
		{
			// Get/Set the dictionary
			m_diction = this;
		}
		
		// Methods
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		// ****************************************************************************
		new public void Clear()
		{
		}
		// ****************************************************************************
		/// <summary>
		/// Initialize values of the collection
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			// Set m_Root
			m_Root = root;
						
			// Set m_Parent
			if (Parent != null)
				m_Parent = Parent;
			
			InitializeCollection();
		}
		protected virtual bool InitializeCollection()
		{
			// Loads only when empty, so a repeated Init does not add duplicates. A history with no
			// rows is queried again on every Init.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			else
				return false;
		}
		private void GetMembers()
		{
			try
			{
				// The parent ID is upper-cased to match the form used in the other lookups here.
				DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				
				foreach(DataRow row in table.Rows)
				{
					VisualFrameworkRoleSettingHistory Obj = CreateMember(row);
					
					if (Obj != null)
						AddMemberToCollection(Obj);
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}
		
		// ****************************************************************************
		/// <summary>
		/// Add member to the collection
		/// </summary>
		internal void AddMemberToCollection(VisualFrameworkRoleSettingHistory Obj)
		{
			// A duplicate StampVersion makes Add throw ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		// ****************************************************************************
		/// <summary>
		/// Index search in the collection
		/// </summary>
		public VisualFrameworkRoleSettingHistory this[int index]
		{
			get
			{
				// The position follows dictionary enumeration order, not version order. An index
				// out of range returns null.
				int ix = -1;
				VisualFrameworkRoleSettingHistory Obj = null;
				
				VisualFrameworkRoleSettingHistories.VisualFrameworkRoleSettingHistoriesEnumerator it = GetEnumerator();
				
				while (it.MoveNext())
				{
					++ix;
					Obj = it.Current;
					if (ix == index) return Obj;
				}
				
				return null;
			}
		}
		
		#region Enumerator Class
		/// <summary>
		/// Enumerator returns typed members instead of DictionaryEntry objects
		/// </summary>
		public class VisualFrameworkRoleSettingHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			
			/// <summary>
			/// Constructor
			/// </summary>
			public VisualFrameworkRoleSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			/// <summary>
			/// Jump to next member in the collection
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Current collection member pointed by enumerator
			/// </summary>
			public VisualFrameworkRoleSettingHistory Current
			{
				get
				{
					Object current = baseEnumerator.Current;
					return ((VisualFrameworkRoleSettingHistory)((DictionaryEntry)current).Value);
				}
			}
			
			/// <summary>
			/// Move the linkage back to the collection start
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		
		//********************************************************************
		/// <summary>
		/// Get typed enumerator
		/// </summary>
		private VisualFrameworkRoleSettingHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}
		
		//********************************************************************
		/// <summary>
		/// Index search members by time stamp
		/// </summary>
		public VisualFrameworkRoleSettingHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		//*************************************************************************
		/// <summary>
		/// Retrieves a member from the list with a specific history time stamp
		/// </summary>
		private VisualFrameworkRoleSettingHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkRoleSettingHistory Obj = null;
			VisualFrameworkRoleSettingHistories.VisualFrameworkRoleSettingHistoriesEnumerator it = GetEnumerator();
			
			while(it.MoveNext())
			{
				Obj = it.Current;
				if (Obj != null)
				{
					// Matches only an exact DateTime; no tolerance is applied.
					if(Obj.StampTime.Equals(TimeStamp))
						return Obj;
				}
			}
			return null;
		}

		//*************************************************************************
		/// <summary>
		/// Retrieves a member from the list with a specific history version
		/// </summary>
		public VisualFrameworkRoleSettingHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkRoleSettingHistory Obj = null;
			VisualFrameworkRoleSettingHistories.VisualFrameworkRoleSettingHistoriesEnumerator it = GetEnumerator();
			
			while(it.MoveNext())
			{
				Obj = it.Current;
				// Members are never null here, because CreateMember's null results are not added.
				if(Obj.StampVersion == Version)
					return Obj;
			}
			return null;
		}

		protected internal VisualFrameworkRoleSettingHistory CreateMember(DataRow row)
		{
			VisualFrameworkRoleSettingHistory Obj = m_Root.Factory.CreateVisualFrameworkRoleSettingHistory(m_Root, m_Parent);
			if (Obj != null)
				Obj.RefreshStamp(row);
			
			return Obj;
		}
	}
}
