using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Past versions of one folder, keyed by StampVersion, loaded from the history table when Init
	/// is called.
	/// </summary>
	public class ReportingBookFolderHistories: DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
	
		#region constructor

		internal ReportingBookFolderHistories()
		{
			// DictionaryBase implements IDictionary explicitly, so this cast view is how members
			// reach Add and Contains.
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
		/// This hides the inherited Clear and does nothing, so the loaded versions stay cached.
		/// </summary>
		public void Clear()
		{
		}

		/// <summary>
		/// A null Parent keeps the earlier parent; on a first call it leaves m_Parent null and
		/// loading will fail.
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
			// Loading runs only while empty, so calling Init again does not reload or duplicate
			// versions.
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
				// The parent id is sent upper-cased, so the history query compares against the
				// upper-case text form of the Guid.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ReportingBookFolderHistory obj ;			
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



		internal void AddMemberToCollection(ReportingBookFolderHistory Obj)
		{
			// Two rows with the same StampVersion make Add throw ArgumentException, stopping the
			// load part-way.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion
		
		#region GetEnumerator method

		public ReportingBookFolderHistories.ReportingBookFolderHistoriesEnumerator GetEnumerator()
		{
			return new ReportingBookFolderHistories.ReportingBookFolderHistoriesEnumerator(base.GetEnumerator());
		}
		#endregion

		#region Indexer Members = Index / Find?

		/// <summary>
		/// Position follows Hashtable order, not version order; an index of -1 or past the end
		/// gives null.
		/// </summary>
		public ReportingBookFolderHistory this[int index]
		{
			get	
			{
				// This is an ok query so we will avoid refreshing whole collection
				int position = -1;
				ReportingBookFolderHistory obj = null;
				ReportingBookFolderHistories.ReportingBookFolderHistoriesEnumerator enumObj = this.GetEnumerator();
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
		public ReportingBookFolderHistory this[System.DateTime Index]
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
		private ReportingBookFolderHistory TimeStamp(System.DateTime TimeStamp)
		{
			ReportingBookFolderHistory member =null;
			ReportingBookFolderHistories.ReportingBookFolderHistoriesEnumerator enumObj = this.GetEnumerator();
			while (enumObj.MoveNext())
			{
				member = enumObj.Current;
				if(member != null)
				{
					// The time must match exactly, down to the tick; the nearest earlier version
					// is never returned.
					if(member.StampTime.Equals(TimeStamp)) return member;
				}
			}
			return null;
		}

		public ReportingBookFolderHistory GetHistoryByVersion(int Version)
		{
			ReportingBookFolderHistory member =null;
			ReportingBookFolderHistories.ReportingBookFolderHistoriesEnumerator enumObj = this.GetEnumerator();
			while (enumObj.MoveNext())
			{
				member = enumObj.Current;
				if(member.StampVersion == Version) return member;
			}
			return null;
		}
		#endregion
		
		#region CreateMember method
    
		/// <summary>
		/// The factory may return null, and a null member is skipped by the caller rather than
		/// stored.
		/// </summary>
		protected internal ReportingBookFolderHistory CreateMember(DataRow dr)
		{
			// Create a new ReportingBookFolderHistory based on the Type from Root.Factory (a delegat similar to eventhandler)
			ReportingBookFolderHistory member = m_Root.Factory.CreateReportingBookFolderHistory(m_Root, m_Parent);
																			
			// Refresh member with specific data from datareader		
			if( member != null )
				member.RefreshStamp (dr);
			
			return member;
		}
		#endregion

		#region ReportingBookFolderHistoriesEnumerator class (internal)
		/// <summary>
		/// The enumerator is a thin wrapper around the enumerator exposed from
		/// the collection (DictionaryBase) class.
		/// Behind the scenes the enumeration is a private .NET class instance designed specifically for that
		/// purpose.
		/// The 'GetEnumerator' method of the CollectionBase class is the
		/// link between the collection and enumeration classes. 
		/// </summary>
		public class ReportingBookFolderHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			
			public ReportingBookFolderHistoriesEnumerator(IEnumerator baseEnum)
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
			public ReportingBookFolderHistory Current
			{
				get
				{
					DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
					return (ReportingBookFolderHistory)entry.Value;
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
