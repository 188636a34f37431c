/*
 * Holds the TestHistory records of one parent object, keyed by StampVersion. Init stores the root
 * and parent, then loads only if the collection is empty. Loading asks the root's data layer for
 * the history IDs of the parent's type and upper-cased ID. It builds one member per row through
 * the factory. Every lookup walks the same enumerator in sequence.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class TestHistories : DictionaryBase
	{
        internal TestHistories()
        {
            // DictionaryBase implements IDictionary, so m_diction writes into this collection's
            // own inner table.
            m_diction = this;
        }
        private IDictionary m_diction;
		
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}

		public void Clear()
		{
		}

        private Root m_Root = null;
        private DataObjectBase m_Parent = null;
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps any parent set earlier.
			if (Parent != null) m_Parent = Parent;
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// Repeated Init calls do not reload a filled collection. The return value tells
			// whether a load happened.
			if (this.Count == 0)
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
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					TestHistory member = CreateMember(dr);
					if (member != null) AddMemberToCollection(member);
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

        internal void AddMemberToCollection(TestHistory Obj)
		{
			// Adding a second member with the same StampVersion throws, because the version is the
			// key.
			m_diction.Add(Obj.StampVersion, Obj);
		}		
	
		public TestHistory this[int index]
		{
			get
			{
				// Starts at -1 so the first item is index 0. A negative or too large index returns
				// null. Order follows the inner hashtable, not version order.
				int count = -1;
				TestHistory obj = null;
				TestHistoriesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					count ++;
					obj = enumerator.Current;
					if (count == index)
					{
						return obj;
					}
				}
				return null;
			}
		}

		private TestHistoriesEnumerator GetEnumerator()
		{
			return new TestHistoriesEnumerator(base.GetEnumerator());
		}

		public class TestHistoriesEnumerator
		{
			IEnumerator baseEnumerator ;

			public TestHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			public TestHistory Current
			{
				get 
				{
					object current = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, and the TestHistory is the
					// value.
					return (TestHistory)((DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		public TestHistory this[DateTime Index]
		{
			get { return this.TimeStamp(Index); }
		}

		private TestHistory TimeStamp(DateTime TimeStamp)
		{
			TestHistory d = null;

			TestHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext()) 
			{
				d = enumerator.Current; 

				if (d != null) 
				{
					// Needs an exact DateTime match. The first match found wins.
					if (d.StampTime.Equals(TimeStamp)) 
                        return d;
				}
			}
			return null;
		}

		public TestHistory GetHistoryByVersion(int Version)
		{
			TestHistory d = null;

			TestHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext()) 
			{
				d = enumerator.Current; 
                if (d.StampVersion == Version) return d;
			}
			return null;
		}

        internal protected TestHistory CreateMember(DataRow dr)
        {
			TestHistory o = m_Root.Factory.CreateTestHistory(m_Root, m_Parent);
			// A null from the factory is returned as is, and GetMembers skips it.
			if (o != null) o.RefreshStamp(dr);
			return o;
		}
	}
}
