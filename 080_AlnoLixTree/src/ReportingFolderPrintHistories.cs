/*
 * Stores the ReportingFolderPrintHistory entries of a single parent object in a DictionaryBase
 * whose keys are the entries' StampVersion values. Init supplies the root and the parent. Then,
 * only while the collection is empty, it reads the parent's history rows and builds one entry per
 * row through the root factory's RefreshStamp path. Lookups by position, by exact stamp time and
 * by version are linear scans over the stored entries.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{	
	public class ReportingFolderPrintHistories : DictionaryBase
	{
		/// <summary>
		/// Holds the instance itself, so dictionary operations use DictionaryBase's IDictionary
		/// implementation over its inner hashtable.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ReportingFolderPrintHistories() 
		{
			m_diction = this;
		}
		public bool	Contains( long key )
		{
			return( m_diction.Contains( key ));
		}
		/// <summary>
		/// Has no body and hides the base Clear, so existing entries remain after it is called
		/// through this type.
		/// </summary>
		public void Clear()
		{
		}
		public void Init ( Root root, DataObjectBase Parent )
		{
			m_Root = root;
			// A null parent does not overwrite an earlier one. The load runs only when Count is 0,
			// so a later Init does not reload.
			if ( Parent != null )
				m_Parent = Parent;
			InitializeCollection();
		}
		protected virtual bool InitializeCollection()
		{
			if ( Count == 0 )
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
				// Selects history rows by the parent's object type and its identification in
				// upper-case text. Null results from CreateMember are left out.
				DataTable objTable = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ReportingFolderPrintHistory obj;
				foreach( DataRow row in objTable.Rows )
				{
					obj = CreateMember( row ) ;
					if ( obj != null )
					{
						AddMemberToCollection( obj );
					}
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}
		internal void AddMemberToCollection( ReportingFolderPrintHistory Obj )
		{
			// Two rows with the same StampVersion make the second Add throw ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// Indexor
		/// </summary>
		public ReportingFolderPrintHistory this[ int index ]
		{
			get
			{
				int i = -1 ;
				ReportingFolderPrintHistory r = null ;
				// The count follows hashtable enumeration order, not version order. An index out
				// of range, negative included, gives null.
				ReportingFolderPrintHistoriesEnumerator e = GetEnumerator();
				while ( e.MoveNext() )
				{
					i++ ;
					r = e.Current ;
					if ( i == index )
					{
						return r ;
					}
				}
				return null ;
			}
		}
		
		/// <summary>
		/// GetEnumerator
		/// </summary>
        private ReportingFolderPrintHistoriesEnumerator GetEnumerator()
		{
            return new ReportingFolderPrintHistoriesEnumerator(m_diction.GetEnumerator());
		}
		public ReportingFolderPrintHistory this[ DateTime Index ]
		{
			get 
			{
                return TimeStamp(Index);
			}
		}
        private ReportingFolderPrintHistory TimeStamp(DateTime TimeStamp)
		{
            ReportingFolderPrintHistory Obj = null;
            ReportingFolderPrintHistoriesEnumerator e = GetEnumerator();
            while (e.MoveNext())
			{
                Obj = e.Current;
				if(Obj!=null)
				{
                    // The match must equal StampTime exactly. The first match is returned, or null
                    // if there is none.
                    if (Obj.StampTime.Equals(TimeStamp))
					{
                        return Obj;
					}
				}
			}
            return null;
		}
		public ReportingFolderPrintHistory GetHistoryByVersion(int Version)
		{
            ReportingFolderPrintHistory Obj = null;
            ReportingFolderPrintHistoriesEnumerator e = GetEnumerator();
            while (e.MoveNext())
			{
                Obj = e.Current;
                // Returns the entry whose StampVersion equals the argument, or null after checking
                // every entry.
                if (Obj.StampVersion == Version)
				{
                    return Obj;
				}
			}
            return null;
		}
        public class ReportingFolderPrintHistoriesEnumerator
		{
			IEnumerator baseEnumerator;
			
			public ReportingFolderPrintHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ReportingFolderPrintHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingFolderPrintHistory) ((DictionaryEntry) obj).Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		protected internal ReportingFolderPrintHistory CreateMember( DataRow dr )
		{
            // Creates the entry for the collection's root and parent, then loads its stamp fields
            // from the row.
            ReportingFolderPrintHistory newobj = m_Root.Factory.CreateReportingFolderPrintHistory(m_Root, m_Parent) ;
			if ( newobj != null )
			{
				newobj.RefreshStamp( dr );
			}
			return newobj;
		}
	}
}
