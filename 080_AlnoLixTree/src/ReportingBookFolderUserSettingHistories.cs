using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Past versions of a folder's user settings, keyed by StampVersion and loaded once by Init.
	/// </summary>
	public class ReportingBookFolderUserSettingHistories: DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
	
		#region constructor

		internal ReportingBookFolderUserSettingHistories()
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
		/// Hides the inherited Clear without clearing, so cached versions remain.
		/// </summary>
		public void Clear()
		{
		}

		/// <summary>
		/// Passing null for Parent keeps whatever parent was set before.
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
			// Loads only while empty, so repeated Init calls do not reload.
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
				// The parent's ObjectType and its upper-cased id select which history rows belong
				// here.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ReportingBookFolderUserSettingHistory obj ;			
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



		internal void AddMemberToCollection(ReportingBookFolderUserSettingHistory Obj)
		{
			// A repeated StampVersion throws and stops the load, leaving the rows before it in the
			// collection.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion
		
		#region GetEnumerator method

		/// <summary>
		/// Private here, so outside code cannot foreach over this collection, unlike the folder
		/// history collection.
		/// </summary>
		private ReportingBookFolderUserSettingHistories.ReportingBookFolderUserSettingHistoriesEnumerator GetEnumerator()
		{
			return new ReportingBookFolderUserSettingHistories.ReportingBookFolderUserSettingHistoriesEnumerator(base.GetEnumerator());
		}
		#endregion

		#region Indexer Members = Index / Find?

		/// <summary>
		/// Position is Hashtable order, not version order; an index out of range returns null.
		/// </summary>
		public ReportingBookFolderUserSettingHistory this[int index]
		{
			get	
			{
				// This is an ok query so we will avoid refreshing whole collection
				int position = -1;
				ReportingBookFolderUserSettingHistory obj = null;
				ReportingBookFolderUserSettingHistories.ReportingBookFolderUserSettingHistoriesEnumerator enumObj = this.GetEnumerator();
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
		public ReportingBookFolderUserSettingHistory this[System.DateTime Index]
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
		private ReportingBookFolderUserSettingHistory TimeStamp(System.DateTime TimeStamp)
		{
			ReportingBookFolderUserSettingHistory member =null;
			ReportingBookFolderUserSettingHistories.ReportingBookFolderUserSettingHistoriesEnumerator enumObj = this.GetEnumerator();
			while (enumObj.MoveNext())
			{
				member = enumObj.Current;
				if(member != null)
				{
					// Exact DateTime equality, including ticks and Kind as compared by Equals;
					// there is no range or nearest match.
					if(member.StampTime.Equals(TimeStamp)) return member;
				}
			}
			return null;
		}

		public ReportingBookFolderUserSettingHistory GetHistoryByVersion(int Version)
		{
			ReportingBookFolderUserSettingHistory member =null;
			ReportingBookFolderUserSettingHistories.ReportingBookFolderUserSettingHistoriesEnumerator enumObj = this.GetEnumerator();
			while (enumObj.MoveNext())
			{
				member = enumObj.Current;
				// Unlike the time lookup, this dereferences each entry without a null check.
				if(member.StampVersion == Version) return member;
			}
			return null;
		}
		#endregion
		
		#region CreateMember method
    
		/// <summary>
		/// A null from the factory is passed back and skipped by GetMembers.
		/// </summary>
		protected internal ReportingBookFolderUserSettingHistory CreateMember(DataRow dr)
		{
			// Create a new ReportingBookFolderUserSettingHistory based on the Type from Root.Factory (a delegat similar to eventhandler)
			ReportingBookFolderUserSettingHistory member = m_Root.Factory.CreateReportingBookFolderUserSettingHistory(m_Root, m_Parent);
																			
			// Refresh member with specific data from datareader		
			if( member != null )
				member.RefreshStamp (dr);
			
			return member;
		}
		#endregion

		#region ReportingBookFolderUserSettingHistoriesEnumerator class (internal)
		/// <summary>
		/// The enumerator is a thin wrapper around the enumerator exposed from
		/// the collection (DictionaryBase) class.
		/// Behind the scenes the enumeration is a private .NET class instance designed specifically for that
		/// purpose.
		/// The 'GetEnumerator' method of the CollectionBase class is the
		/// link between the collection and enumeration classes. 
		/// </summary>
		public class ReportingBookFolderUserSettingHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			
			public ReportingBookFolderUserSettingHistoriesEnumerator(IEnumerator baseEnum)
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
			public ReportingBookFolderUserSettingHistory Current
			{
				get
				{
					DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
					return (ReportingBookFolderUserSettingHistory)entry.Value;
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
