/*
 * Holds the history stamps of one parent object in a DictionaryBase keyed by StampVersion. Init
 * stores the root and parent and, only if the collection is empty, asks the root's data layer for
 * history IDs matching the parent's object type and upper-cased identification. Each row becomes
 * an entry through the factory and RefreshStamp. Lookups by position, stamp time or version walk
 * the entries one by one.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class SettingValueHistories : DictionaryBase
	{
		private IDictionary m_diction;
		Root m_Root = null;

		DataObjectBase m_Parent = null;

    internal SettingValueHistories()
    {
      // m_diction is this instance itself, so Add and Contains use DictionaryBase's own
      // dictionary.
      m_diction = this;
    }

		public bool Contains(long key)
		{
			// Keys are ints, so a long outside the int range returns false before the cast.
			// Without the range check, 4294967297 would wrap to key 1.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		/// <summary>
		/// This hides the base Clear, so a call on this type keeps all entries. A call through a
		/// DictionaryBase or IDictionary reference still empties the collection.
		/// </summary>
		public new void Clear()
		{
			// no need to cleanup, because the garbage collector takes over...
		}

		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps any parent set by an earlier Init.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		/// <summary>
		/// The result is true only when members were loaded. A second Init on a filled collection
		/// does not reload it.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if (Count==0)
			{
				// Read Members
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
					SettingValueHistory obj;
					obj = CreateMember(dr);

					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(SettingValueHistory Obj)
		{
			// Two rows with the same StampVersion make Add throw, which ends GetMembers.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		public SettingValueHistory this[int index]
		{
			get
			{
				//not the best implementation 
				int i=-1;
				// Positions follow the dictionary's hash-table order, which need not match version
				// order. A negative or too large index returns null.
				SettingValueHistory o;
				SettingValueHistoriesEnumerator enu = GetEnumerator();
				while (enu.MoveNext())
				{
					i++;
					o=enu.Current;
					if (i==index) return o;
				}
				return null;
			}
		}

		private SettingValueHistoriesEnumerator GetEnumerator()
		{
			return new SettingValueHistoriesEnumerator(base.GetEnumerator());
		}

		//give a timestamp 
		public SettingValueHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>
		/// returns first object that matches timestamp will return null if not found...
		/// </summary>
		/// <param name="TimeStamp">Timestamp to compare to</param>

		private SettingValueHistory TimeStamp(DateTime TimeStamp)
		{
			// DateTime.Equals compares ticks exactly, so a time that differs by one millisecond
			// finds nothing.
			SettingValueHistory o = null;
			SettingValueHistoriesEnumerator enu = GetEnumerator();
			while (enu.MoveNext())
			{
				o = enu.Current;
				if ( o != null)
				{
					if (o.StampTime.Equals(TimeStamp))
					{
						return o;
					}
				}
			}
			return null;
		}

		public SettingValueHistory GetHistoryByVersion(int Version)
		{
			// The version is found by scanning the entries rather than by key lookup. The first
			// match is returned, or null when there is none.
			SettingValueHistory o = null;
			SettingValueHistoriesEnumerator enu = GetEnumerator();
			while (enu.MoveNext())
			{
				o = enu.Current;
				if (o.StampVersion == Version)
				{
					return o;
				}
			}
			return null;
		}

		//custom enumerator class
		public class SettingValueHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public SettingValueHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator=baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SettingValueHistory Current
			{
				get{
					//get the Value-Entry   
					object current=baseEnumerator.Current;
					return (SettingValueHistory)((DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		protected internal SettingValueHistory CreateMember(DataRow dr)
		{
			// The member is created for this root and parent and filled only with stamp data from
			// the row. A null from the factory is passed back and skipped by GetMembers.
			SettingValueHistory dob = m_Root.Factory.CreateSettingValueHistory(m_Root, m_Parent);
			if (dob != null)
			{
				dob.RefreshStamp(dr);
			}
			return dob;
		}

	}
}
