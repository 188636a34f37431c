/*
 * Keeps the stamped history entries of one parent object in a dictionary keyed by stamp version,
 * built on DictionaryBase. Init stores root and parent and then fills the dictionary once from the
 * rows the root's data layer returns for the parent, using the root's factory to make each entry.
 * Position, stamp-time and version lookups all scan the typed enumerator linearly, in the
 * unspecified order of the underlying hashtable.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	public class ReportingUserSettingHistories : DictionaryBase
	{
		#region member variables
		/// <summary>
		/// The same object seen as IDictionary, used for Add and Contains against DictionaryBase's
		/// internal table.
		/// </summary>
		private IDictionary			m_diction;
		private Root			m_Root;
		private	DataObjectBase	m_Parent;
		#endregion
		internal ReportingUserSettingHistories()
		{
			m_diction = this;
		}

		/// <summary>
		/// Keys are int stamp versions, so a long key is looked up as the matching int key.
		/// </summary>
		public bool Contains(long key)
		{
			// Values outside the int range return false instead of being wrapped by the cast;
			// 4294967296 would become 0 otherwise.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{

		}

		public void Init(Root root,
						 DataObjectBase Parent)
		{
			m_Root = root;
			// The parent is only replaced when a non-null one is given.
			if (Parent !=  null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// Loads only into an empty collection, so repeated Init calls do not duplicate or
			// refresh entries.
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
				// The query is given the parent's object type and its identification text in upper
				// case.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
					ReportingUserSettingHistory obj = CreateMember(dr);
					if (obj !=  null)
					{
						this.AddMemberToCollection(obj);
					}				
				}
			}
			catch(Exception e)
			{throw e;}
		}

		internal void AddMemberToCollection(ReportingUserSettingHistory Obj)
		{
			// Stamp version is the key, so two rows with the same version make Add throw out of
			// GetMembers and Init.
			m_diction.Add(Obj.StampVersion,Obj);
		}

		public ReportingUserSettingHistory this[int index]
		{
			get
			{
				// Starting at -1 makes the first entry position 0; positions outside the count
				// return null.
				int i=-1;
				ReportingUserSettingHistory obj = null;
				ReportingUserSettingHistoriesEnumerator enumerator = this.GetEnumerator();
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
		private ReportingUserSettingHistoriesEnumerator GetEnumerator()
		{
			return new ReportingUserSettingHistoriesEnumerator(base.GetEnumerator());
		}
		public ReportingUserSettingHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		private ReportingUserSettingHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingUserSettingHistory obj = null;
			ReportingUserSettingHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj != null) // Robust
				{
					// Exact DateTime equality is needed; the first matching entry in enumeration
					// order is returned.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return obj;
					}
				}
			}
			return null;
		}
		
		public ReportingUserSettingHistory GetHistoryByVersion(int Version)
		{
			ReportingUserSettingHistory obj = null;
			ReportingUserSettingHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				// Entries are not checked for null here before StampVersion is read.
				if (obj.StampVersion==Version)
				{
					return obj;
				}
			}
			return null;
		}

		protected internal ReportingUserSettingHistory CreateMember(DataRow dr)
		{
			// When the factory gives null, null is returned and the entry is not added by
			// GetMembers.
			ReportingUserSettingHistory obj = m_Root.Factory.CreateReportingUserSettingHistory(m_Root, m_Parent);
			if (obj !=null)
			{
				obj.RefreshStamp(dr); // Refreshen des Objekts
			}
			return obj;
		}

#region ReportingUserSettingHistories Enumerator

		public class ReportingUserSettingHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ReportingUserSettingHistoriesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingUserSettingHistory Current {
				get {
					object objKeyValuePair = baseEnumerator.Current;
					// Unwraps the DictionaryEntry from the base enumerator and casts its Value to
					// the history entry type.
					return (ReportingUserSettingHistory) ((DictionaryEntry) objKeyValuePair).Value;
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
