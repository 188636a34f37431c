/*
 * Holds the stored history stamps of one data object, keyed by stamp version, and loads them from
 * the database the first time Init finds the collection empty. Init records the root and parent,
 * then InitializeCollection calls GetMembers, which asks the root's data layer for the history IDs
 * of the parent's object type and upper-cased identification. GetMembers turns each returned row
 * into a member through the root's factory. Lookups by position, by time stamp and by version all
 * walk the same typed enumerator over the underlying hashtable entries, so position follows hash
 * order, not load order.
 */
namespace AlnoLix.Tree{
	using System;
	using System.Collections;
	using System.Data;
	using System.Xml.Schema;

	using Torvodex.Common.Tools;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools;

	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.ObjectRepresentation;
	using AlnoLix.ServerAPI.XMLQueries;
	using AlnoLix.ServerAPI.Database;

public class DatabaseProviderHistories : DictionaryBase
{
	/// <summary>
	/// Refers to this same object through its IDictionary interface, so Add and Contains reach the
	/// DictionaryBase storage.
	/// </summary>
	private System.Collections.IDictionary m_diction;
	private Root m_Root;
	private DataObjectBase m_Parent;

	internal DatabaseProviderHistories()
	{
		m_diction = this;
	}

	public bool Contains(long key)
	{
		// Keys are stored as boxed int versions, so the long must be narrowed before lookup; a
		// value outside the int range returns false instead of overflowing the cast. Example:
		// Contains(7L) looks up int 7.
		return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
	}

	public void Clear()
	{
	}
	
	public void Init(Root root, DataObjectBase Parent)
	{
		m_Root = root;
		// A null Parent keeps whatever parent an earlier call set.
		if (Parent != null) {
			m_Parent = Parent;
		}
		InitializeCollection();
	}

	protected virtual bool InitializeCollection()
	{
		// Only an empty collection is loaded, so a second Init neither reloads nor duplicates
		// members.
		if (Count==0) {
			GetMembers();
			return true;
		}
		return false;
	}

	private void GetMembers()
	{
		try {
			DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
			DatabaseProviderHistory member;
			foreach (DataRow dr in table.Rows) {
				member = CreateMember(dr);
				if (member!=null) {
					AddMemberToCollection(member);
				}
			}
		} catch(Exception ex) {
			throw ex;
		}
	}

	internal void AddMemberToCollection(DatabaseProviderHistory Obj)
	{
		// The hashtable-backed Add throws ArgumentException if two histories share a StampVersion.
		m_diction.Add(Obj.StampVersion,Obj);
	}
	
	public DatabaseProviderHistory this[int index]
	{
		get
		{
			// Counts entries in enumeration order; a negative index or one past the end returns
			// null.
			int iter = -1;
			DatabaseProviderHistory obj=null;
			DatabaseProviderHistoriesEnumerator enumerator= GetEnumerator();
			while (enumerator.MoveNext())
			{
					iter = iter + 1;
					obj = enumerator.Current;
					if (iter == index) {
						return obj;
					}
			}
			return null;
		}
	}

	private DatabaseProviderHistoriesEnumerator GetEnumerator()
	{
		return new DatabaseProviderHistoriesEnumerator(base.GetEnumerator());
	}


	public DatabaseProviderHistory this[DateTime Index]
	{
		get
		{
			return TimeStamp(Index);
		}
	}
	
	private DatabaseProviderHistory TimeStamp(System.DateTime TimeStamp) {
		DatabaseProviderHistory member = null;
		DatabaseProviderHistoriesEnumerator enumerator = GetEnumerator();
		while (enumerator.MoveNext())
		{
			member = enumerator.Current;
			if (member!=null) {
			  // Only an exact DateTime match is returned; there is no nearest-stamp search.
			  if (member.StampTime.Equals(TimeStamp)) {
			  	  return member;
			  }
			}
		}
	  return null;
	}

	public class DatabaseProviderHistoriesEnumerator
	{
		private System.Collections.IEnumerator baseEnumerator;

		public DatabaseProviderHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
		{
			baseEnumerator = baseEnum;
		}
		
		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();
		}
		
		public DatabaseProviderHistory Current
		{
			get
			{
				object obj = baseEnumerator.Current;
				// Each underlying item is a DictionaryEntry whose Value is the history object.
				return (DatabaseProviderHistory) ((DictionaryEntry)obj).Value;
			}
		}
		
		public void Reset()
		{
			baseEnumerator.Reset();
		}
	}

	public DatabaseProviderHistory GetHistoryByVersion(int Version)
	{
		DatabaseProviderHistory member = null;
		DatabaseProviderHistoriesEnumerator enumerator = GetEnumerator();
		while (enumerator.MoveNext())
		{
			member = enumerator.Current;
			if (member.StampVersion==Version) {
			  	  return member;
			}
		}
	  return null;
	}
	
	protected internal DatabaseProviderHistory CreateMember(DataRow dr)
	{
		DatabaseProviderHistory member;
		
		// The factory builds a history bound to root and parent, and RefreshStamp then fills it
		// from the row; a null from the factory is passed back, and GetMembers skips it.
		member = m_Root.Factory.CreateDatabaseProviderHistory(m_Root,m_Parent);
		if (member != null) {
			member.RefreshStamp(dr);
		}
		return member;
	}

}


}
