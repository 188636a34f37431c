/*
 * Wraps stored history rows as objects with getter-only properties, and groups history entries for
 * one parent into collections keyed by version. The HistoryBase subclasses copy one DataRow's
 * columns into private fields in RefreshMember. Each property getter calls GetMembers first when
 * Loaded is false, so values are only available once the base class has loaded the row. The two
 * history collections load once: Init stores the root and parent, then GetMembers asks
 * Root.Data.SelectHistoryIDs for rows matching the parent's object type and id. Each row becomes
 * an entry built by the root's factory, stamped from its row and stored under its StampVersion.
 * Lookups by position, timestamp or version all walk the same typed enumerator over the stored
 * entries.
 */
using System;
using AlnoLix.Tools;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;

#pragma warning disable 1591
namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds the ID, IDReplicationItem, Ordinal and Value columns of one history row.
	/// </summary>
	public class ModelReplicationItemParameterHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReplicationItem;
		private int m_Ordinal;
		private string m_Value;
		
		internal ModelReplicationItemParameterHistory(DataObjectBase Parent) : base(Parent)
		{

		}
		
		/// <summary>
		/// Maps one row onto the fields. The ID columns go through DWConvertion.ToGuid and Ordinal
		/// through Convert.ToInt32, while a DBNull Value becomes null instead of failing the string
		/// cast.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReplicationItem = DWConvertion.ToGuid(dr["IDReplicationItem"]);
			m_Ordinal = Convert.ToInt32(dr["Ordinal"]);
			if (!(dr["Value"] is System.DBNull))
				m_Value = (string) dr["Value"];
			else
				m_Value = null;
		}
		
		/// <summary>
		/// Each getter calls GetMembers when Loaded is false, so the first read of any property
		/// loads the row and later reads return the stored fields.
		/// </summary>
		public Guid ID 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}
		public Guid IDReplicationItem 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDReplicationItem;
			}
		}
		public int Ordinal 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Ordinal;
			}
		}
		public string Value 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Value;
			}
		}
	}

	/// <summary>
	/// Collection of history entries for one parent, keyed by StampVersion. m_diction points at
	/// this instance, so adds and lookups go through the IDictionary interface of DictionaryBase.
	/// </summary>
	public class ModelPreferredRoleHistories : System.Collections.DictionaryBase
	{
		System.Collections.IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;
	
		internal ModelPreferredRoleHistories()
		{
			m_diction=this;
		}
		
		/// <summary>
		/// Rejects keys outside the int range before casting, because the unchecked cast would
		/// wrap: 4294967297 would otherwise become 1 and could match version 1.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}


		public void Clear()
		{

		}
		
		/// <summary>
		/// Passing a null Parent keeps any parent set earlier. A parent must be present by the time
		/// an empty collection loads, or GetMembers fails on the null reference.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
				m_Parent = Parent;

			InitializeCollection();
		}

		/// <summary>
		/// Loads from the store only when no entries are held yet, and reports whether it did, so
		/// calling Init again on a filled collection adds nothing.
		/// </summary>
		virtual protected bool InitializeCollection()
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		
		private void GetMembers()
		{
			try
			{
				// The parent's identification is upper-cased in its string form before it is
				// passed as the query argument.
				DataTable dtb = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dtb.Rows)
				{
					// Rows for which the factory returns null are skipped.
					ModelPreferredRoleHistory obj = CreateMember(dr);
					if (obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}
		internal void AddMemberToCollection(ModelPreferredRoleHistory Obj)
		{
			// The underlying hashtable throws ArgumentException if two rows carry the same
			// StampVersion, which aborts the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		/// <summary>
		/// Counts positions along the enumeration, starting from -1 so that the first entry is
		/// index 0. The order is that of the underlying hashtable, not load order. An index below
		/// 0, or not less than Count, yields null.
		/// </summary>
		public ModelPreferredRoleHistory this[int index] 
		{
			get
			{
				int i = -1;
				ModelPreferredRoleHistory obj = null;
				ModelPreferredRoleHistoriesEnumerator enums = GetEnumerator();
				while (enums.MoveNext())
				{
					i ++;
					obj = enums.Current;
					if (i == index) return obj;
				}
				return null;
			}
		}
		
		private ModelPreferredRoleHistoriesEnumerator GetEnumerator()
		{
			return new ModelPreferredRoleHistoriesEnumerator(base.GetEnumerator());
		}
		public ModelPreferredRoleHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// Returns the first entry whose StampTime equals the argument exactly, ticks included, or
		/// null if none does.
		/// </summary>
		private ModelPreferredRoleHistory TimeStamp(DateTime TimeStamp)
		{
			ModelPreferredRoleHistory obj = null;
			ModelPreferredRoleHistoriesEnumerator enums = GetEnumerator();
			while (enums.MoveNext())
			{
				obj = enums.Current;
				if (obj != null)
					if (obj.StampTime.Equals(TimeStamp))
						return obj;
			}
			return null;
		}
		
		/// <summary>
		/// Returns the entry whose StampVersion equals Version, or null when none matches.
		/// </summary>
		public ModelPreferredRoleHistory GetHistoryByVersion(int Version)
		{
			ModelPreferredRoleHistory obj = null;
			ModelPreferredRoleHistoriesEnumerator enums = GetEnumerator();
			while (enums.MoveNext())
			{
				obj = enums.Current;
				if (obj.StampVersion==Version)
					return obj;
			}
			return null;
		}
		
		/// <summary>
		/// The factory builds the entry for this root and parent. RefreshStamp then fills its stamp
		/// fields from the row, which AddMemberToCollection needs for the key.
		/// </summary>
		protected internal ModelPreferredRoleHistory CreateMember(DataRow dr)
		{
			ModelPreferredRoleHistory obj = m_Root.Factory.CreateModelPreferredRoleHistory(m_Root, m_Parent);
			if (obj != null)
				obj.RefreshStamp(dr);
			return obj;
		}
		
		public class ModelPreferredRoleHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public ModelPreferredRoleHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Casts each dictionary entry's Value back to the history type. Reading Current before
			/// MoveNext, or after it returns false, throws, as with any hashtable enumerator.
			/// </summary>
			public ModelPreferredRoleHistory Current 
			{
				get 
				{
					object obj;
					obj = baseEnumerator.Current;
					return (ModelPreferredRoleHistory) ((System.Collections.DictionaryEntry) obj).Value;
				}
			}
			
			public void Reset() 
			{ 
				baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// Uses the same load-once, version-keyed scheme as the preferred-role collection above, but
	/// the factory creates member-relation history entries.
	/// </summary>
	public class ModelMemberRelationHistories : System.Collections.DictionaryBase
	{
		System.Collections.IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;
	
		internal ModelMemberRelationHistories()
		{
			m_diction=this;
		}
		
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}


		public void Clear()
		{

		}
		
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
				m_Parent = Parent;

			InitializeCollection();
		}

		virtual protected bool InitializeCollection()
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		
		private void GetMembers()
		{
			try
			{
				DataTable dtb = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dtb.Rows)
				{
					ModelMemberRelationHistory obj = CreateMember(dr);
					if (obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}
		internal void AddMemberToCollection(ModelMemberRelationHistory Obj)
		{
			// Two rows with the same StampVersion make this Add throw as well.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		public ModelMemberRelationHistory this[int index] 
		{
			get
			{
				int i = -1;
				ModelMemberRelationHistory obj = null;
				ModelMemberRelationHistoriesEnumerator enums = GetEnumerator();
				while (enums.MoveNext())
				{
					i ++;
					obj = enums.Current;
					if (i == index) return obj;
				}
				return null;
			}
		}
		
		private ModelMemberRelationHistoriesEnumerator GetEnumerator()
		{
			return new ModelMemberRelationHistoriesEnumerator(base.GetEnumerator());
		}
		public ModelMemberRelationHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		private ModelMemberRelationHistory TimeStamp(DateTime TimeStamp)
		{
			ModelMemberRelationHistory obj = null;
			ModelMemberRelationHistoriesEnumerator enums = GetEnumerator();
			while (enums.MoveNext())
			{
				obj = enums.Current;
				if (obj != null)
					if (obj.StampTime.Equals(TimeStamp))
						return obj;
			}
			return null;
		}
		
		public ModelMemberRelationHistory GetHistoryByVersion(int Version)
		{
			ModelMemberRelationHistory obj = null;
			ModelMemberRelationHistoriesEnumerator enums = GetEnumerator();
			while (enums.MoveNext())
			{
				obj = enums.Current;
				if (obj.StampVersion==Version)
					return obj;
			}
			return null;
		}
		
		protected internal ModelMemberRelationHistory CreateMember(DataRow dr)
		{
			ModelMemberRelationHistory obj = m_Root.Factory.CreateModelMemberRelationHistory(m_Root, m_Parent);
			if (obj != null)
				obj.RefreshStamp(dr);
			return obj;
		}
		
		public class ModelMemberRelationHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public ModelMemberRelationHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			public ModelMemberRelationHistory Current 
			{
				get 
				{
					object obj;
					obj = baseEnumerator.Current;
					return (ModelMemberRelationHistory) ((System.Collections.DictionaryEntry) obj).Value;
				}
			}
			
			public void Reset() 
			{ 
				baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// Holds the ID, attribute, member and attribute-table ids and the optional Value of one
	/// history row, loaded lazily through the getters.
	/// </summary>
	public class ModelMemberAttributeValueHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDModelAttribute;
		private Guid m_IDModelMember;
		private Guid m_IDModelDimensionAttributTable;
		private string m_Value;
		
		internal ModelMemberAttributeValueHistory(DataObjectBase Parent) : base(Parent)
		{

		}
		
		/// <summary>
		/// All four ids go through DWConvertion.ToGuid. Only Value may be DBNull, in which case it
		/// maps to null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelAttribute = DWConvertion.ToGuid(dr["IDModelAttribute"]);
			m_IDModelMember = DWConvertion.ToGuid(dr["IDModelMember"]);
			m_IDModelDimensionAttributTable = DWConvertion.ToGuid(dr["IDModelDimensionAttributTable"]);
			if (!(dr["Value"] is System.DBNull))
				m_Value = (string) dr["Value"];
			else
				m_Value = null;
		}
		
		public Guid ID 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}
		public Guid IDModelAttribute 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelAttribute;
			}
		}
		public Guid IDModelMember 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelMember;
			}
		}
		public Guid IDModelDimensionAttributTable 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelDimensionAttributTable;
			}
		}
		public string Value 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Value;
			}
		}
	}

	/// <summary>
	/// History row carrying ID, IDModelTable, Name and an optional Description.
	/// </summary>
	public class ModelImportExportHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDModelTable;
		private string m_Name;
		private string m_Description;
		
		internal ModelImportExportHistory(DataObjectBase Parent) : base(Parent)
		{

		}
		
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelTable = DWConvertion.ToGuid(dr["IDModelTable"]);
			// Name is cast straight to string, so the row must hold a non-null Name, and a DBNull
			// there throws InvalidCastException. Description is the only column mapped to null.
			m_Name = (string) dr["Name"];
			if (!(dr["Description"] is System.DBNull))
				m_Description = (string) dr["Description"];
			else
				m_Description = null;
		}
		
		public Guid ID 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}
		public Guid IDModelTable 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelTable;
			}
		}
		public string Name 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Name;
			}
		}
		public string Description 
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Description;
			}
		}
	}
}
