/*
 * Collects the saved history versions of one repository role parent, keyed by StampVersion. Init
 * stores the parent and loads only into an empty collection: GetMembers selects history rows by
 * the parent's object type and upper-case ID, and CreateMember builds one history object per row.
 * Item, ItemByTime and GetHistoryByVersion each scan the entries linearly with the nested
 * enumerator.
 */
namespace FendeZo
{
	using System.ComponentModel;
	using System.Runtime.InteropServices;

	[Description("The history collection object for data type RepositoryRole")]
	[Guid("f98e961e-7bb6-4ff2-8eaa-b49dd1542122")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public  class RepositoryRoleHistories : System.Collections.DictionaryBase
	{
		private  System.Collections.IDictionary m_diction;
		private  Root m_Root;
		private  DataObjectBase m_Parent;

		internal RepositoryRoleHistories(
			Root root)
		{
			// Keeps an IDictionary view of this instance, because DictionaryBase exposes Add and
			// Contains only through that interface.
			m_diction = this ;
			m_Root = root;
		}
		[ DispId(50000),Description("Tests if the member with the long/Key key is contained in this collection.") ]
		public bool Contains(long key)
		{
			// Values outside the int range return false before the cast, so 4294967296 cannot wrap
			// to 0 and match a version 0 key.
			return  key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key) ;
		}
		/// <summary>
		/// Hides DictionaryBase.Clear with an empty body for calls made through this type; calls
		/// through the base type or IDictionary still clear the entries.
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
				// A null Parent keeps whatever parent was set before.
				if (Parent != null)
				{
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
			// Returns true only when a load ran. A collection that already has entries is left as
			// it is, and an empty result leaves Count at 0, so a later Init queries again.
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
					RepositoryRoleHistory obj = CreateMember(dr);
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
		internal void AddMemberToCollection(RepositoryRoleHistory Obj)
		{
			// Throws on a duplicate StampVersion, which stops GetMembers partway.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		[ DispId(50010),Description("Returns a RepositoryRoleHistory by index. Returns null if no RepositoryRoleHistory with the given index was found.") ]
		public RepositoryRoleHistory Item(
			int index)
		{
			// Index 0 is the first enumerated entry. The sequence follows the hashtable's order
			// rather than version order, and an index out of range gives null.
			int i = -1;
			RepositoryRoleHistory obj = null;
			
			RepositoryRoleHistoriesEnumerator enumer = GetEnumerator();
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
		private RepositoryRoleHistoriesEnumerator GetEnumerator()
		{
			return new RepositoryRoleHistoriesEnumerator(base.GetEnumerator());
		}
		[ DispId(50011),Description("Returns a RepositoryRoleHistory by time stamp.Returns null if no RepositoryRoleHistory with the correct timestamp was found.") ]
		public RepositoryRoleHistory ItemByTime(System.DateTime Index)
		{
			return TimeStamp(Index);
		}
		private RepositoryRoleHistory TimeStamp(
			System.DateTime TimeStamp)
		{
			RepositoryRoleHistory obj = null;
			
			RepositoryRoleHistoriesEnumerator enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				obj = enumer.Current;
				if (obj != null)
				{
					// Matches only an identical tick count and returns the first such entry.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return (obj);
					}
				}
			}
			return null;
		}
		[ DispId(50012),Description("Returns a RepositoryRoleHistory by version. Returns null if no RepositoryRoleHistory with the given version was found.") ]
		public RepositoryRoleHistory GetHistoryByVersion(
			int Version)
		{
			RepositoryRoleHistory obj = null;
			
			RepositoryRoleHistoriesEnumerator enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				obj = enumer.Current;
				// Walks every entry comparing StampVersion; with unique keys, at most one entry
				// can match.
				if (obj.StampVersion == Version)
				{
					return (obj);
				}
			}
			return null;
		}
		protected internal RepositoryRoleHistory CreateMember(System.Data.DataRow dr)
		{
			RepositoryRoleHistory obj = new RepositoryRoleHistory(m_Root , m_Parent);
			if (obj != null)
			{
				// The row supplies the stamp data before the object is returned for adding.
				obj.RefreshStamp(dr);
			}

			return obj;
		}

		public class RepositoryRoleHistoriesEnumerator
		{
			private  System.Collections.IEnumerator baseEnumerator;

			public RepositoryRoleHistoriesEnumerator( System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext() ;
			}

			public RepositoryRoleHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;					
					// Casts the base item to DictionaryEntry and returns its Value; MoveNext must
					// have returned true first.
					return (RepositoryRoleHistory) ((System.Collections.DictionaryEntry) obj).Value;
				} 
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
