/*
 * Loads and holds the stamped history entries of one parent object in a hashtable-backed
 * dictionary keyed by stamp version. Init has to run first. It stores the root and parent and,
 * only while the dictionary is empty, asks the root's data layer for the parent's history rows. It
 * then builds each entry through the root's factory and adds it. Lookups by position, stamp time
 * and version all walk the same typed enumerator, so each is a linear scan in the hashtable's
 * unspecified order.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	public class ReportingTaskReportHistories : DictionaryBase
	{
		#region member variables
		/// <summary>
		/// Refers to this instance through its IDictionary interface, so Add and Contains reach the
		/// table that DictionaryBase keeps internally.
		/// </summary>
		private IDictionary			m_diction;
		private Root			m_Root;
		private	DataObjectBase	m_Parent;
		#endregion
		internal ReportingTaskReportHistories()
		{
			m_diction = this;
		}

		/// <summary>
		/// Keys are int stamp versions, so a long key is looked up as the matching int key.
		/// </summary>
		public bool Contains(long key)
		{
			// The range check keeps an out-of-range long from wrapping in the unchecked cast:
			// 4294967301 would otherwise become 5 and match version 5.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{

		}

		public void Init(Root root,
						 DataObjectBase Parent)
		{
			m_Root = root;
			// A null parent leaves any earlier parent in place.
			if (Parent !=  null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// A collection that already has entries is not reloaded, so a second Init keeps the
			// old entries; the result tells whether a load ran.
			if(Count == 0)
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
				// The parent's identification is upper-cased before it is passed to the query.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
					ReportingTaskReportHistory obj = CreateMember(dr);
					if (obj !=  null)
					{
						this.AddMemberToCollection(obj);
					}				
				}
			}
			catch(Exception e)
			{throw e;}
		}

		internal void AddMemberToCollection(ReportingTaskReportHistory Obj)
		{
			// Keyed by stamp version; a second entry with the same version makes Add throw, and
			// GetMembers passes that on to Init's caller.
			m_diction.Add(Obj.StampVersion,Obj);
		}

		public ReportingTaskReportHistory this[int index]
		{
			get
			{
				// Counting starts at -1 so the first entry is position 0; a negative or too large
				// index yields null.
				int i=-1;
				ReportingTaskReportHistory obj = null;
				ReportingTaskReportHistoriesEnumerator enumerator = this.GetEnumerator();
				while (enumerator.MoveNext())
				{
					i = i+1;
					obj = enumerator.Current;
					if (i==index)
					{
						return obj;
					}
				}
				return null;
			}
		}
		private ReportingTaskReportHistoriesEnumerator GetEnumerator()
		{
			return new ReportingTaskReportHistoriesEnumerator(base.GetEnumerator());
		}
		public ReportingTaskReportHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		private ReportingTaskReportHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingTaskReportHistory obj = null;
			ReportingTaskReportHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj != null) // Robust
				{
					// Matches on exact DateTime equality and returns the first hit in enumeration
					// order.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return obj;
					}
				}
			}
			return null;
		}
		
		public ReportingTaskReportHistory GetHistoryByVersion(int Version)
		{
			ReportingTaskReportHistory obj = null;
			ReportingTaskReportHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				// Unlike the stamp-time lookup, this scan does not skip null entries.
				if (obj.StampVersion==Version)
				{
					return obj;
				}
			}
			return null;
		}

		protected internal ReportingTaskReportHistory CreateMember(DataRow dr)
		{
			// A null from the factory is returned unchanged, and GetMembers then skips it.
			ReportingTaskReportHistory obj = m_Root.Factory.CreateReportingTaskReportHistory(m_Root, m_Parent);
			if (obj !=null)
			{
				obj.RefreshStamp(dr); // Refreshen des Objekts
			}
			return obj;
		}

#region ReportingTaskReportHistories Enumerator

		public class ReportingTaskReportHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ReportingTaskReportHistoriesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingTaskReportHistory Current {
				get {
					object objKeyValuePair = baseEnumerator.Current;
					// Each base item is a DictionaryEntry, so Current unwraps its Value and casts
					// it to the entry type.
					return (ReportingTaskReportHistory) ((DictionaryEntry) objKeyValuePair).Value;
				}
			}

			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}

#endregion
	}
}
