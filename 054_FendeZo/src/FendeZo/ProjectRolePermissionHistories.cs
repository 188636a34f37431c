/*
 * Holds the stored history versions of one parent object, keyed by each version's StampVersion.
 * Init records the parent. If the collection is empty, GetMembers then asks the root's data layer
 * for history rows by the parent's type name and upper-case ID, and CreateMember turns each row
 * into a history object. Lookups by position, time stamp or version all walk the entries through
 * the nested enumerator, which unwraps the DictionaryEntry values.
 */
namespace FendeZo
{
	using System.ComponentModel;
	using System.Runtime.InteropServices;

	[Description("The history collection object for data type ProjectRolePermission")]
	[Guid("a3ba0580-3560-4388-a118-9dc8c8d8d711")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public  class ProjectRolePermissionHistories : System.Collections.DictionaryBase
	{
		private  System.Collections.IDictionary m_diction;
		private  Root m_Root;
		private  DataObjectBase m_Parent;

		internal ProjectRolePermissionHistories(
			Root root)
		{
			// DictionaryBase implements IDictionary's Add and Contains explicitly, so this
			// self-reference is how the class reaches them.
			m_diction = this ;
			m_Root = root;
		}

		[ DispId(50000),Description("Tests if the member with the long/Key key is contained in this collection.") ]
		public bool Contains(long key)
		{
			// The range check stops an out-of-range long from wrapping on the int cast. For
			// example, 4294967297 would become 1 and could match version 1; instead the method
			// returns false.
			return  key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key) ;
		}

		/// <summary>
		/// This empty Clear hides the inherited one for callers that hold this type, so the loaded
		/// history stays. A call through DictionaryBase or IDictionary still reaches the base
		/// Clear.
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
				// A null Parent leaves the previously stored parent in place.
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
			// Loads only into an empty collection, so repeated Init calls don't add rows twice. If
			// the store returned no rows, the next Init queries it again.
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
					ProjectRolePermissionHistory obj = CreateMember(dr);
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

		internal void AddMemberToCollection(ProjectRolePermissionHistory Obj)
		{
			// Adding a second history with the same StampVersion throws, which ends the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		[ DispId(50010),Description("Returns a ProjectRolePermissionHistory by index. Returns null if no ProjectRolePermissionHistory with the given index was found.") ]
		public ProjectRolePermissionHistory Item(
			int index)
		{
			// Counting starts at -1 so the first entry gets index 0. The order is that of the
			// underlying hashtable, not sorted by version, and a negative or too-large index
			// returns null.
			int i = -1;
			ProjectRolePermissionHistory obj = null;
			
			ProjectRolePermissionHistoriesEnumerator enumer = GetEnumerator();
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

		private ProjectRolePermissionHistoriesEnumerator GetEnumerator()
		{
			return new ProjectRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}


		[ DispId(50011),Description("Returns a ProjectRolePermissionHistory by time stamp.Returns null if no ProjectRolePermissionHistory with the correct timestamp was found.") ]
		public ProjectRolePermissionHistory ItemByTime(System.DateTime Index)
		{
			return TimeStamp(Index);
		}


		private ProjectRolePermissionHistory TimeStamp(
			System.DateTime TimeStamp)
		{
			ProjectRolePermissionHistory obj = null;
			
			ProjectRolePermissionHistoriesEnumerator enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				obj = enumer.Current;
				if (obj != null)
				{
					// DateTime.Equals compares ticks exactly, so a time that differs by one tick
					// finds nothing; the first match wins.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return (obj);
					}
				}
			}
			return null;
		}

		[ DispId(50012),Description("Returns a ProjectRolePermissionHistory by version. Returns null if no ProjectRolePermissionHistory with the given version was found.") ]
		public ProjectRolePermissionHistory GetHistoryByVersion(
			int Version)
		{
			ProjectRolePermissionHistory obj = null;
			
			ProjectRolePermissionHistoriesEnumerator enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				obj = enumer.Current;
				// Scans all values and compares StampVersion instead of doing a keyed lookup.
				if (obj.StampVersion == Version)
				{
					return (obj);
				}
			}
			return null;
		}

		protected internal ProjectRolePermissionHistory CreateMember(System.Data.DataRow dr)
		{
			ProjectRolePermissionHistory obj = new ProjectRolePermissionHistory(m_Root , m_Parent);
			if (obj != null)
			{
				// The new history object takes its stamp fields from the row before it is added.
				obj.RefreshStamp(dr);
			}

			return obj;
		}

		public class ProjectRolePermissionHistoriesEnumerator
		{
			private  System.Collections.IEnumerator baseEnumerator;

			public ProjectRolePermissionHistoriesEnumerator( System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext() ;
			}

			public ProjectRolePermissionHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;					
					// Valid only after MoveNext has returned true. Each item from the base
					// enumerator is a DictionaryEntry whose Value is the history object.
					return (ProjectRolePermissionHistory) ((System.Collections.DictionaryEntry) obj).Value;
				} 
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
