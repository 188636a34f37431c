/*
 * Keeps the history entries of one parent object, keyed by StampVersion, and loads them once when
 * Init is called on an empty collection. GetMembers queries the root's data layer for the parent's
 * history ids and builds a stamped history object for each row through the root's factory.
 * Positional, time-stamp and version lookups scan the entries with a typed enumerator that unwraps
 * the dictionary values.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for DatabaseProviderAuthenticationHistories.
	/// </summary>
	public class DatabaseProviderAuthenticationHistories : System.Collections.DictionaryBase
	{
		#region Data members

		/// <summary>
		/// Refers back to this instance, so Add and Contains use the DictionaryBase hashtable
		/// through IDictionary.
		/// </summary>
		private IDictionary		m_diction;
		private Root		m_Root;
		private DataObjectBase	m_Parent;

		#endregion
		
		#region Constructor

		internal DatabaseProviderAuthenticationHistories() 
		{
			m_diction = this;
		}

		#endregion

		#region Checking Keys and Indexers
		
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}

		#endregion
		
		#region Initializing Methods

		/// <summary>
		/// Has no body, so calling it removes nothing from the collection.
		/// </summary>
		public void Clear()
		{
		}

		/// <summary>
		/// Call this before any lookup, since loading needs both fields. Passing a null parent
		/// keeps the one stored earlier.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			this.m_Root = root;
			if (Parent != null)
				this.m_Parent = Parent;

			InitializeCollection();
		}

		#endregion

		#region Initialize Collection

		protected virtual bool InitializeCollection()
		{
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}

			return false;
		}

		#endregion

		#region Private Methods
		/// <summary>
		/// Queries with the parent's object type and its upper-cased identification. A repeated
		/// StampVersion among the rows makes the hashtable Add throw.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				DatabaseProviderAuthenticationHistory History;
				foreach(DataRow dr in dt.Rows)
				{
					History = CreateMember(dr);
					if (History != null)
						AddMemberToCollection(History);
				}

			}
			catch (Exception err)
			{
				throw err;
			}
		}

		internal void AddMemberToCollection(DatabaseProviderAuthenticationHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// Return object by index
		/// </summary>
		public DatabaseProviderAuthenticationHistory this[int index]
		{
			// The position follows hashtable order rather than version order. For example, index 0
			// is the first entry enumerated; an out-of-range index returns null.
			get
			{ 
				int i = -1;
				DatabaseProviderAuthenticationHistory obj = null;
				DatabaseProviderAuthenticationHistoriesEnumerator Enumerator = this.GetEnumerator();
				while(Enumerator.MoveNext())
				{
					i++;
					obj = Enumerator.Current;
					if (i == index)
						return obj;
				}

				return null ;
			}
		}

		private DatabaseProviderAuthenticationHistoriesEnumerator GetEnumerator()
		{
			return new DatabaseProviderAuthenticationHistories.DatabaseProviderAuthenticationHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Return object by TimeStamp member
		/// </summary>
		public DatabaseProviderAuthenticationHistory this [DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// Return object by TimeStamp
		/// </summary>
		private DatabaseProviderAuthenticationHistory TimeStamp(DateTime TimeStamp)
		{
			DatabaseProviderAuthenticationHistory obj = null ;

			DatabaseProviderAuthenticationHistoriesEnumerator Enumerator = this.GetEnumerator();
			while(Enumerator.MoveNext())
			{
				obj = Enumerator.Current;
				if (obj != null)
				{
					if (obj.StampTime.Equals(TimeStamp))
						return obj ;
				}
			}
			
			return null ;
		}

		/// <summary>
		/// Performs a linear search on StampVersion and returns null when the version is absent.
		/// </summary>
		public DatabaseProviderAuthenticationHistory GetHistoryByVersion(int Version)
		{
			DatabaseProviderAuthenticationHistory obj = null ;

			DatabaseProviderAuthenticationHistoriesEnumerator Enumerator = this.GetEnumerator();
			while(Enumerator.MoveNext())
			{
				obj = Enumerator.Current;
				if (obj.StampVersion == Version)
					return obj ;
			}

			return null ;
		}

		/// <summary>
		/// Reads the stamp from the row only when the factory returned an object; a null result is
		/// passed back to the caller unchanged.
		/// </summary>
		protected internal DatabaseProviderAuthenticationHistory CreateMember(DataRow dr)
		{
			DatabaseProviderAuthenticationHistory member = m_Root.Factory.CreateDatabaseProviderAuthenticationHistory(m_Root, m_Parent);
			if (member != null)
			{
				member.RefreshStamp(dr);
			}		

			return member;
		}

		#endregion

		public class DatabaseProviderAuthenticationHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public DatabaseProviderAuthenticationHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public DatabaseProviderAuthenticationHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (DatabaseProviderAuthenticationHistory)((DictionaryEntry)obj).Value;

				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

	}
}
