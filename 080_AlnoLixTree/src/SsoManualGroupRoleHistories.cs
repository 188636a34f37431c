/*
 * Collects the stored change records of one parent as SsoManualGroupRoleHistory objects in a
 * Hashtable-backed dictionary whose key is each record's StampVersion. Init has to come first: it
 * stores the root and parent that GetMembers uses to fetch the parent's history rows, and it loads
 * only into an empty collection. Each row becomes a member through the root's factory and holds
 * just its stamp data. Position, timestamp and version lookups all scan the typed enumerator in
 * dictionary order, which is not sorted by version.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class SsoManualGroupRoleHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

        internal SsoManualGroupRoleHistories()
		{
			// The IDictionary members of DictionaryBase are explicit implementations, so this
			// interface view of the object is what reaches Add and Contains.
			m_diction = this;
		}

		public bool Contains(long key)
		{
			// Stored keys are boxed ints, and a boxed long never equals them, hence the cast.
			// Checking the int range first keeps, e.g., 4294967301 from wrapping to 5 and
			// reporting version 5 as present.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}

        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // Passing null leaves the previously stored parent in place.
            if (Parent != null) m_Parent = Parent;
            InitializeCollection();
        }
 
		protected virtual bool InitializeCollection()
		{
			// A non-empty collection is left as is, so repeated Init calls don't re-add existing
			// versions and hit duplicate-key errors.
			if (Count == 0)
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
				// History rows are selected by the parent's object type and its identification as
				// an upper-case string.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper()) ;
				foreach (DataRow dr in dt.Rows)
				{
					SsoManualGroupRoleHistory obj = CreateMember(dr);
					if(obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception ex)
			{
				throw ex ;
			}
		}
		internal void AddMemberToCollection(SsoManualGroupRoleHistory Obj)
		{
			// Two histories with the same version cannot coexist; the second add throws
			// ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		public SsoManualGroupRoleHistory this[int index]
		{
			get
			{
                int cnt = -1;
				SsoManualGroupRoleHistory obj = null ;
				SsoManualGroupRoleHistoriesEnumerator e = GetEnumerator();
				while (e.MoveNext())
				{
					cnt++;
					obj = e.Current;
					// Zero-based position in enumeration order; out-of-range or negative values
					// end the loop and yield null.
					if (cnt == index) return obj;
				}
				return null ;
			}
		}

		private SsoManualGroupRoleHistoriesEnumerator GetEnumerator()
		{
            return new SsoManualGroupRoleHistoriesEnumerator(base.GetEnumerator());
		}

		public SsoManualGroupRoleHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);  
			}
		}

		private SsoManualGroupRoleHistory TimeStamp(DateTime TimeStamp)
		{
			SsoManualGroupRoleHistory obj = null ;
			SsoManualGroupRoleHistoriesEnumerator e = GetEnumerator();
			while (e.MoveNext())
			{
				obj = e.Current;
				if(obj != null)
				{
					// Only an exact tick-for-tick timestamp match is found; the first one in
					// enumeration order wins.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return obj;
					}
				}
			}
			return null ;
		}

		/// <summary>
		/// Gets the history with exact the specified Version number.
		/// </summary>
		/// <param name="Version">Version number of a history object</param>
		public SsoManualGroupRoleHistory GetHistoryByVersion(int Version)
		{
			SsoManualGroupRoleHistory obj = null ;
			SsoManualGroupRoleHistoriesEnumerator e = GetEnumerator();
			while (e.MoveNext())
			{
				obj = e.Current;
				if (obj.StampVersion == Version)
				{
					return obj;
				}
			}
			return null ;
		}
		
		protected internal SsoManualGroupRoleHistory CreateMember(DataRow dr)
		{
            // A null from the factory makes GetMembers skip the row.
            SsoManualGroupRoleHistory obj = m_Root.Factory.CreateSsoManualGroupRoleHistory(m_Root, m_Parent);
			if(obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}



		/// <summary>
		/// This class is a type-safe enumerator for the SsoManualGroupRoleHistories collection.
		/// </summary>
		public class SsoManualGroupRoleHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoManualGroupRoleHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoManualGroupRoleHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Entries are DictionaryEntry pairs; only the Value, the history object, is
					// handed out.
					return (SsoManualGroupRoleHistory)(((DictionaryEntry)obj).Value);
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}


	}
}
