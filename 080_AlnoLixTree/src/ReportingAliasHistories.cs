/*
 * Collects the history entries of one parent object into a dictionary keyed by StampVersion. Init
 * records root and parent, then InitializeCollection fills the collection once, while it is still
 * empty. GetMembers fetches rows by the parent's object type and upper-case identification, builds
 * each entry through the root's factory and RefreshStamp, and adds it. Indexers and
 * GetHistoryByVersion search linearly through the typed enumerator instead of using the key.
 */
using System;
namespace AlnoLix.Tree
{

	/// <summary>
	/// Summary description for ReportingAliasHistories.
	/// </summary>
	public class ReportingAliasHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Constructor init the dictionnary
		/// </summary>
		internal ReportingAliasHistories()
		{
			// The self-reference typed as IDictionary gives access to the explicitly implemented
			// Add and Contains of DictionaryBase.
			m_diction = this;
		}
	
		private System.Collections.IDictionary m_diction;

		public bool Contains(long key)
		{
			// Keys below int.MinValue or above int.MaxValue return false at once; others are cast
			// and looked up as int keys.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}
		//	-------
		//	Init 
		//	-------
		private Root m_Root;
		private DataObjectBase m_Parent;

		public void Init(Root root,DataObjectBase Parent)
		{
			m_Root = root;
			// The parent is replaced only by a non-null value, and one must be set before the
			// first load, since GetMembers reads it.
			if(Parent != null)
				m_Parent = Parent;
			//	I can't call an overridable function from the constructor
			//	according to VStudio help
			//	==> explicit call to Initialize 
			//	otherwise it will be called everytime the object will be loaded in memory
			InitializeCollection();
		}
		//	-----------------
		//	Initialize
		//	-----------------
		protected virtual bool InitializeCollection()
		{
			// A non-empty collection returns false and keeps its members, which keeps a second
			// Init from adding duplicates.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		//
		//	-----------------
		//	GetMembers
		//	-----------------
		private void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ReportingAliasHistory obj;
				foreach(System.Data.DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					if(obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch(Exception Ex)
			{
				throw Ex;
			}
		}
		//	--------------
		//	AddMember
		//	--------------
		internal void AddMemberToCollection(ReportingAliasHistory Obj)
		{
			// A second entry with the same StampVersion makes the hashtable throw instead of
			// replacing the first.
			m_diction.Add(Obj.StampVersion,Obj);
		}
		//	---------
		//	Index
		//	---------
		public ReportingAliasHistory this[int index]
		{
			get
			{ 
				// The counter starts at -1 so the first item visited is position 0; an index of 3
				// returns the fourth item enumerated, in hashtable order, or null if fewer exist.
				int i = -1;
				ReportingAliasHistory thecur = null;
				ReportingAliasHistories.ReportingAliasHistoriesEnumerator enumerator = this.GetEnumerator();
				while(enumerator.MoveNext())
				{
					i++;
					thecur = enumerator.Current;
					if (i == index)
					{
						return thecur;
					}
				}
				return null;
			}
		}
		//	-------------
		//	GetEnumerator
		//	-------------
		private ReportingAliasHistories.ReportingAliasHistoriesEnumerator GetEnumerator()
		{
			return new ReportingAliasHistories.ReportingAliasHistoriesEnumerator(base.GetEnumerator());
		}
		//
		//	---------
		//	Timestamp
		//	---------
		public ReportingAliasHistory this[DateTime Index]
		{
			get
			{ 
				return this.TimeStamp(Index);
			}
		}

		private ReportingAliasHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingAliasHistory obj = null;
			ReportingAliasHistories.ReportingAliasHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj != null)
				{
					// Only an exact tick match is returned; the first match found ends the search.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return obj;
					}
				}
			}
			return null;
		}
		//
		//	-----------------
		//	GetHistoryByVersion
		//	-----------------
		public ReportingAliasHistory GetHistoryByVersion(int Version)
		{
			ReportingAliasHistory obj = null;
			ReportingAliasHistories.ReportingAliasHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj.StampVersion == Version)
				{
					return obj;
				}
			}
			return null;
		}
		//	-------------
		//	Create member
		//	-------------
		protected internal ReportingAliasHistory CreateMember(System.Data.DataRow dr)
		{
			// The returned entry may be null, and then RefreshStamp is not called and the caller
			// skips it.
			ReportingAliasHistory Obj = m_Root.Factory.CreateReportingAliasHistory(m_Root,m_Parent);
			if (Obj != null)
			{
				Obj.RefreshStamp(dr);
			}
			return Obj;
		}
	
		//	-------
		//	class ReportingAliasHistoriesEnumerator
		//	-------
		public class ReportingAliasHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ReportingAliasHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ReportingAliasHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// The base item is a DictionaryEntry; its Value is cast back to the history
					// type.
					return (ReportingAliasHistory)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		//	-----------
		//	endof class ReportingAliasHistoriesEnumerator
		//	-----------
	}
}
