using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Past versions of one report book, keyed by StampVersion, loaded once by Init.
	/// </summary>
	public class ReportingBookHistories: DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
	
		#region constructor

		internal ReportingBookHistories()
		{
			m_diction = this;
		}
		#endregion

		#region public method

		/// <summary>
		/// Keys are int stamp versions, so a long key is looked up as the matching int key.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// Does nothing, so the loaded versions stay in memory.
		/// </summary>
		public void Clear()
		{
		}

		/// <summary>
		/// A null Parent leaves the earlier parent in place.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root    = root;
			if (Parent != null)
			{
				m_Parent  = Parent;
			}
			this.InitializeCollection();
		}
		#endregion
		
		#region properties and methods (protected)

		protected virtual bool InitializeCollection()
		{
			// Loading is skipped when anything is already present, so Init can be called twice
			// without duplicates.
			if( Count == 0 )
			{
				GetMembers();
				return true;
			}
			return false;
		}
		#endregion

		#region private methods(private)

		private void GetMembers()
		{
			try
			{		
				// The query key is the parent's type name and upper-cased id text.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ReportingBookHistory obj ;			
				foreach (DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null) 
						AddMemberToCollection(obj);
				}
			}
			catch (Exception error)
			{
				throw error;
			}
		}



		internal void AddMemberToCollection(ReportingBookHistory Obj)
		{
			// A duplicate StampVersion throws ArgumentException and ends the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion
		
		#region GetEnumerator method

		/// <summary>
		/// Private, so callers outside this class cannot enumerate the versions directly.
		/// </summary>
		private ReportingBookHistories.ReportingBookHistoriesEnumerator GetEnumerator()
		{
			return new ReportingBookHistories.ReportingBookHistoriesEnumerator(base.GetEnumerator());
		}
		#endregion

		#region Indexer Members = Index / Find?

		/// <summary>
		/// Order follows the hash table, not version number; out-of-range indexes return null.
		/// </summary>
		public ReportingBookHistory this[int index]
		{
			get	
			{
				// This is an ok query so we will avoid refreshing whole collection
				int position = -1;
				ReportingBookHistory obj = null;
				ReportingBookHistories.ReportingBookHistoriesEnumerator enumObj = this.GetEnumerator();
				while (enumObj.MoveNext())
				{
					position++;
					obj = enumObj.Current;

					if (position == index)
					{
						return obj;
					}
				}						
				return null;	// index was out of range.	
			}
		}

		/// <summary>
		/// 时间戳方式选取
		/// </summary>
		public ReportingBookHistory this[System.DateTime Index]
		{
			get 
			{
				return this.TimeStamp(Index);
			}
		}

		/// <summary>
		/// 根据时间戳选取
		/// </summary>
		/// <param name="TimeStamp"></param>
		/// <returns></returns>
		private ReportingBookHistory TimeStamp(System.DateTime TimeStamp)
		{
			ReportingBookHistory member =null;
			ReportingBookHistories.ReportingBookHistoriesEnumerator enumObj = this.GetEnumerator();
			while (enumObj.MoveNext())
			{
				member = enumObj.Current;
				if(member != null)
				{
					// Only an exact timestamp match is returned; otherwise the result is null.
					if(member.StampTime.Equals(TimeStamp)) return member;
				}
			}
			return null;
		}

		public ReportingBookHistory GetHistoryByVersion(int Version)
		{
			ReportingBookHistory member =null;
			ReportingBookHistories.ReportingBookHistoriesEnumerator enumObj = this.GetEnumerator();
			while (enumObj.MoveNext())
			{
				member = enumObj.Current;
				// Entries are dereferenced without a null check, unlike the time lookup.
				if(member.StampVersion == Version) return member;
			}
			return null;
		}
		#endregion
		
		#region CreateMember method
    
		/// <summary>
		/// Returns null when the factory does; the caller then skips it.
		/// </summary>
		protected internal ReportingBookHistory CreateMember(DataRow dr)
		{
			// Create a new ReportingBookHistory based on the Type from Root.Factory (a delegat similar to eventhandler)
			ReportingBookHistory member = m_Root.Factory.CreateReportingBookHistory(m_Root, m_Parent);
																			
			// Refresh member with specific data from datareader		
			if( member != null )
				member.RefreshStamp (dr);
			
			return member;
		}
		#endregion

		#region ReportingBookHistoriesEnumerator class (internal)
		/// <summary>
		/// The enumerator is a thin wrapper around the enumerator exposed from
		/// the collection (DictionaryBase) class.
		/// Behind the scenes the enumeration is a private .NET class instance designed specifically for that
		/// purpose.
		/// The 'GetEnumerator' method of the CollectionBase class is the
		/// link between the collection and enumeration classes. 
		/// </summary>
		public class ReportingBookHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			
			public ReportingBookHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
  
			/// <summary>
			/// Increments the position of the enumerator
			/// </summary>
			/// <returns></returns>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Gets the value of the current object in the enumerator.
			/// Not to be confused with Current method of the Either version of the enumerator 
			/// </summary>
			public ReportingBookHistory Current
			{
				get
				{
					DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
					return (ReportingBookHistory)entry.Value;
				}
			} 
      
			/// <summary>
			/// returns the enumerator to its starting position, before the first entry. 
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		#endregion

	}
}
