/*
 * Holds the stored history records of one tree object in two near-identical keyed collections,
 * ProjectAliasHistories and ModelStoredProcedureHistories. Init takes the root and parent, then
 * loads only if the collection is still empty. GetMembers asks Root.Data.SelectHistoryIDs for the
 * rows matching the parent's object type and upper-cased identification, turns each row into a
 * history through the root's factory and RefreshStamp, and stores it keyed by its StampVersion.
 * Lookups by position, stamp time or version all walk the typed enumerator wrapper linearly and
 * return null when nothing matches.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	#region ProjectAliasHistories

	/// <summary>ProjectAliasHistories collection class</summary>
	public class ProjectAliasHistories : DictionaryBase
	{
		/// <summary>
		/// The inherited Dictionary view, kept in a field so members are added and tested through
		/// it; keys are int stamp versions and values are ProjectAliasHistory objects.
		/// </summary>
		private IDictionary m_diction;
		/// <summary>
		/// Root and parent are set by Init and read by GetMembers and CreateMember, so Init must
		/// run before any load.
		/// </summary>
		private Root m_Root;
		private DataObjectBase m_Parent;

		#region Constructor and factory methods
		internal ProjectAliasHistories()
		{
			m_diction = Dictionary;
		}

		/// <summary>
		/// Keys are int versions, so a long outside the int range is answered false before the
		/// cast; without the range check 4294967297 would wrap to 1 and could match version 1.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}

		/// <summary>
		/// A null Parent leaves m_Parent as it was, so a later Init can change the root while
		/// keeping the earlier parent.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;

			if(Parent != null)
			{
				m_Parent = Parent;
			}

			InitializeCollection();
		}
		#endregion Constructor and factory methods

		#region Initialization methods
		/// <summary>
		/// Loads only when Count is 0 and returns true in that case; a second Init on a filled
		/// collection keeps the existing members and returns false, so nothing is reloaded.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			//Check for initialization
			if(Count == 0)
			{
				//Call Read function from database
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Each row yields one history, and rows for which CreateMember returns null are left out.
		/// Two rows with the same StampVersion make the dictionary Add throw, and that exception
		/// propagates out of Init.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// The parent's identification is upper-cased before it is passed as the filter
				// value, together with the parent's object type.
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				foreach(System.Data.DataRow dr in dt.Rows)
				{
					ProjectAliasHistory member = CreateMember(dr);
					if(member != null)
					{
						AddMemberToCollection(member);
					}				
				}
			}
			catch(System.Exception e)
			{
				throw e;
			}
		}
		#endregion Initialization methods

		#region CollectionBase attributes
		/// <summary>
		/// Keyed by StampVersion, so versions must be unique within one parent; a duplicate version
		/// throws ArgumentException from the dictionary.
		/// </summary>
		internal void AddMemberToCollection(ProjectAliasHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion CollectionBase attributes

		#region Index Operator
		/// <summary>
		/// Positional access, not a key lookup: it counts entries from 0 while enumerating and
		/// returns the one reached at index, so index 2 returns the third entry visited. The order
		/// is whatever the dictionary yields, not necessarily version order; a negative or
		/// too-large index returns null after a full pass.
		/// </summary>
		public ProjectAliasHistory this[int index]
		{
			get
			{
				int myIndex = -1;
				ProjectAliasHistory myObj = null;
				
				ProjectAliasHistoriesEnumerator myEnumerator = GetEnumerator();
				while(myEnumerator.MoveNext())
				{
					myIndex ++;
					myObj = myEnumerator.Current;
					if(myIndex == index)
					{
						return myObj;
					}
				}

				return null;
			}
		}	
		#endregion Index Operator

		#region public Methods
		/// <summary>
		/// Wraps the base enumerator so that Current yields typed histories instead of
		/// DictionaryEntry pairs; being private, it is used only by the lookups in this class.
		/// </summary>
		private ProjectAliasHistoriesEnumerator GetEnumerator()
		{
			return new ProjectAliasHistoriesEnumerator(base.GetEnumerator());
		}

		#endregion public Methods

		#region Additional Methods (TVDataAccessTool: {Protected})
		public ProjectAliasHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
				
		/// <summary>
		/// Returns the first history whose StampTime equals the argument exactly; DateTime.Equals
		/// compares ticks, so a value that is one tick off does not match and null is returned.
		/// </summary>
		private ProjectAliasHistory TimeStamp(DateTime TimeStamp)
		{
			ProjectAliasHistory mem = null;
			ProjectAliasHistoriesEnumerator myEnumerator = GetEnumerator();
			while( myEnumerator.MoveNext() )
			{
				mem = myEnumerator.Current;
				if( mem!=null)
				{
					if(mem.StampTime.Equals(TimeStamp))
					{
						return mem;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// Scans linearly for the matching StampVersion, the same value that is used as the
		/// dictionary key, and returns null when no member has it.
		/// </summary>
		public ProjectAliasHistory GetHistoryByVersion(int Version)
		{
			ProjectAliasHistory mem = null;
			ProjectAliasHistoriesEnumerator myEnumerator = GetEnumerator();
			while( myEnumerator.MoveNext() )
			{
				mem = myEnumerator.Current;
				if(mem.StampVersion == Version)
				{
					return mem;
				}
			}
			return null;
		}

		/// <summary>
		/// The factory may return null; in that case no row is read and GetMembers drops the entry.
		/// Otherwise RefreshStamp is given the row before the history is returned.
		/// </summary>
		protected internal ProjectAliasHistory CreateMember(DataRow dr)
		{
			ProjectAliasHistory mem = m_Root.Factory.CreateProjectAliasHistory(m_Root, m_Parent);
			if(mem!=null)
			{
				mem.RefreshStamp(dr);
			}
			return mem;
		}
		#endregion Additional Methods (TVDataAccessTool: {Protected})

		#region System IEnumerator wrapper class
		/// <summary>
		/// Typed wrapper over the dictionary enumerator. Current unpacks the DictionaryEntry value,
		/// so reading it before MoveNext or after the end fails just as the base enumerator does.
		/// </summary>
		public class ProjectAliasHistoriesEnumerator
		{
			IEnumerator baseEnumerator;
			public ProjectAliasHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ProjectAliasHistory Current
			{
				get 
				{
					object pair = baseEnumerator.Current;
					return (ProjectAliasHistory) ((DictionaryEntry) pair).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion System IEnumerator wrapper class
	}
	#endregion	ProjectAliasHistories

	#region ModelStoredProcedureHistories

	/// <summary>ModelStoredProcedureHistories collection class</summary>
	public class ModelStoredProcedureHistories : DictionaryBase
	{
		/// <summary>
		/// Same keyed-by-StampVersion store as ProjectAliasHistories, here holding
		/// ModelStoredProcedureHistory values.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		#region Constructor and factory methods
		internal ModelStoredProcedureHistories()
		{
			m_diction = Dictionary;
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

			if(Parent != null)
			{
				m_Parent = Parent;
			}

			InitializeCollection();
		}
		#endregion Constructor and factory methods

		#region Initialization methods
		/// <summary>
		/// Loads from SelectHistoryIDs only while the collection is empty and returns whether a
		/// load was attempted.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			//Check for initialization
			if(Count == 0)
			{
				//Call Read function from database
				GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				foreach(System.Data.DataRow dr in dt.Rows)
				{
					ModelStoredProcedureHistory member = CreateMember(dr);
					if(member != null)
					{
						AddMemberToCollection(member);
					}				
				}
			}
			catch(System.Exception e)
			{
				throw e;
			}
		}
		#endregion Initialization methods

		#region CollectionBase attributes
		/// <summary>
		/// A repeated StampVersion makes Add throw, which aborts the load in GetMembers.
		/// </summary>
		internal void AddMemberToCollection(ModelStoredProcedureHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion CollectionBase attributes

		#region Index Operator
		/// <summary>
		/// Index counts entries in enumeration order from 0; out-of-range values return null.
		/// </summary>
		public ModelStoredProcedureHistory this[int index]
		{
			get
			{
				int myIndex = -1;
				ModelStoredProcedureHistory myObj = null;
				
				ModelStoredProcedureHistoriesEnumerator myEnumerator = GetEnumerator();
				while(myEnumerator.MoveNext())
				{
					myIndex ++;
					myObj = myEnumerator.Current;
					if(myIndex == index)
					{
						return myObj;
					}
				}

				return null;
			}
		}	
		#endregion Index Operator

		#region public Methods
		private ModelStoredProcedureHistoriesEnumerator GetEnumerator()
		{
			return new ModelStoredProcedureHistoriesEnumerator(base.GetEnumerator());
		}

		#endregion public Methods

		#region Additional Methods (TVDataAccessTool: {Protected})
		public ModelStoredProcedureHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
				
		private ModelStoredProcedureHistory TimeStamp(DateTime TimeStamp)
		{
			ModelStoredProcedureHistory mem = null;
			ModelStoredProcedureHistoriesEnumerator myEnumerator = GetEnumerator();
			while( myEnumerator.MoveNext() )
			{
				mem = myEnumerator.Current;
				if( mem!=null)
				{
					if(mem.StampTime.Equals(TimeStamp))
					{
						return mem;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// Linear search on StampVersion; an unknown version returns null.
		/// </summary>
		public ModelStoredProcedureHistory GetHistoryByVersion(int Version)
		{
			ModelStoredProcedureHistory mem = null;
			ModelStoredProcedureHistoriesEnumerator myEnumerator = GetEnumerator();
			while( myEnumerator.MoveNext() )
			{
				mem = myEnumerator.Current;
				if(mem.StampVersion == Version)
				{
					return mem;
				}
			}
			return null;
		}

		/// <summary>
		/// Members come from CreateModelStoredProcedureHistory with the shared root and parent; a
		/// null result is returned unchanged and skipped by GetMembers.
		/// </summary>
		protected internal ModelStoredProcedureHistory CreateMember(DataRow dr)
		{
			ModelStoredProcedureHistory mem = m_Root.Factory.CreateModelStoredProcedureHistory(m_Root, m_Parent);
			if(mem!=null)
			{
				mem.RefreshStamp(dr);
			}
			return mem;
		}
		#endregion Additional Methods (TVDataAccessTool: {Protected})

		#region System IEnumerator wrapper class
		/// <summary>
		/// MoveNext and Reset forward to the dictionary enumerator; Current casts the entry value
		/// to ModelStoredProcedureHistory.
		/// </summary>
		public class ModelStoredProcedureHistoriesEnumerator
		{
			IEnumerator baseEnumerator;
			public ModelStoredProcedureHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ModelStoredProcedureHistory Current
			{
				get 
				{
					object pair = baseEnumerator.Current;
					return (ModelStoredProcedureHistory) ((DictionaryEntry) pair).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion System IEnumerator wrapper class
	}
	#endregion	ModelStoredProcedureHistories
}
