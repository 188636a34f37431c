/*
 * Manages the history versions stored for one custom group property value, using each version's
 * StampVersion as the dictionary key. Init records the parent. If no entries are loaded yet,
 * GetMembers fetches history rows for the parent's object type and upper-case ID from the root's
 * data layer and adds one history object per row, created by CreateMember. Position, time-stamp
 * and version lookups all walk the stored values through the nested enumerator, which unwraps each
 * DictionaryEntry.
 */
namespace FendeZo
{
	using System.ComponentModel;
	using System.Runtime.InteropServices;

	[Description("The history collection object for data type SsoCustomGroupPropertyValue")]
	[Guid("41a40d76-492b-4393-a0e6-0679ca476236")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public  class SsoCustomGroupPropertyValueHistories : System.Collections.DictionaryBase
	{
		private  System.Collections.IDictionary m_diction;
		private  Root m_Root;
		private  DataObjectBase m_Parent;

		internal SsoCustomGroupPropertyValueHistories(
			Root root)
		{
			// The explicit IDictionary members of DictionaryBase, Add and Contains, are reached
			// through this reference to the instance itself.
			m_diction = this ;
			m_Root = root;
		}

		[ DispId(50000),Description("Tests if the member with the long/Key key is contained in this collection.") ]
		public bool Contains(long key)
		{
			// The range check comes first because casting, for example, 4294967298 to int yields
			// 2, which could wrongly find version 2; such keys return false instead.
			return  key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key) ;
		}

		/// <summary>
		/// Declared with the same name as DictionaryBase.Clear, so it hides that method when called
		/// on this type and loaded versions are kept; the base Clear still runs through a base or
		/// IDictionary reference.
		/// </summary>
		[ DispId(50001),Description("This method is empty and does nothing. It prevents from being executed.") ]
		public void Clear()
		{
		}

		[ DispId(50002),Description("Init the collection with the object related to the parent only") ]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				if (Parent != null)
				{
					// A null Parent does not overwrite the parent stored by an earlier call.
					m_Parent = Parent;
				}
				InitializeCollection();
			}
			catch (System.Exception exc)
			{
				throw new COMTreeException(exc);
			}
		}

		protected virtual bool InitializeCollection()
		{
			// Rows are fetched only while the collection is empty, so a second Init after a
			// successful load adds nothing. An empty result keeps Count at 0 and lets a later Init
			// query again.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		private  void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType() , m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow dr in dt.Rows)
				{
					SsoCustomGroupPropertyValueHistory obj = CreateMember(dr);
					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch (System.Exception ex)
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(SsoCustomGroupPropertyValueHistory Obj)
		{
			// A repeated StampVersion makes the dictionary throw, and the load stops at that row.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		[ DispId(50010),Description("Returns a SsoCustomGroupPropertyValueHistory by index. Returns null if no SsoCustomGroupPropertyValueHistory with the given index was found.") ]
		public SsoCustomGroupPropertyValueHistory Item(
			int index)
		{
			// Starts one below zero so the first item enumerated has index 0. The order comes from
			// the hashtable, not from version numbers, and indexes below 0 or past the last entry
			// return null.
			int i = -1;
			SsoCustomGroupPropertyValueHistory obj = null;
			
			SsoCustomGroupPropertyValueHistoriesEnumerator enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				i++;
				obj = enumer.Current;
				if (i == index)
				{
					return (obj);
				}
			}
			return null;
		}

		private SsoCustomGroupPropertyValueHistoriesEnumerator GetEnumerator()
		{
			return new SsoCustomGroupPropertyValueHistoriesEnumerator(base.GetEnumerator());
		}


		[ DispId(50011),Description("Returns a SsoCustomGroupPropertyValueHistory by time stamp.Returns null if no SsoCustomGroupPropertyValueHistory with the correct timestamp was found.") ]
		public SsoCustomGroupPropertyValueHistory ItemByTime(System.DateTime Index)
		{
			return TimeStamp(Index);
		}


		private SsoCustomGroupPropertyValueHistory TimeStamp(
			System.DateTime TimeStamp)
		{
			SsoCustomGroupPropertyValueHistory obj = null;
			
			SsoCustomGroupPropertyValueHistoriesEnumerator enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				obj = enumer.Current;
				if (obj != null)
				{
					// Equality is exact to the tick, so only an identical time stamp matches, and
					// the first match is returned.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return (obj);
					}
				}
			}
			return null;
		}

		[ DispId(50012),Description("Returns a SsoCustomGroupPropertyValueHistory by version. Returns null if no SsoCustomGroupPropertyValueHistory with the given version was found.") ]
		public SsoCustomGroupPropertyValueHistory GetHistoryByVersion(
			int Version)
		{
			SsoCustomGroupPropertyValueHistory obj = null;
			
			SsoCustomGroupPropertyValueHistoriesEnumerator enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				obj = enumer.Current;
				// Searches the values in order and returns the first entry whose StampVersion
				// equals Version.
				if (obj.StampVersion == Version)
				{
					return (obj);
				}
			}
			return null;
		}

		protected internal SsoCustomGroupPropertyValueHistory CreateMember(System.Data.DataRow dr)
		{
			SsoCustomGroupPropertyValueHistory obj = new SsoCustomGroupPropertyValueHistory(m_Root , m_Parent);
			if (obj != null)
			{
				// Fills the new object's stamp from the row before GetMembers adds it.
				obj.RefreshStamp(dr);
			}

			return obj;
		}

		public class SsoCustomGroupPropertyValueHistoriesEnumerator
		{
			private  System.Collections.IEnumerator baseEnumerator;

			public SsoCustomGroupPropertyValueHistoriesEnumerator( System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext() ;
			}

			public SsoCustomGroupPropertyValueHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;					
					// Each base item is a DictionaryEntry; its Value is cast to the history type.
					// Read only after MoveNext has returned true.
					return (SsoCustomGroupPropertyValueHistory) ((System.Collections.DictionaryEntry) obj).Value;
				} 
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
