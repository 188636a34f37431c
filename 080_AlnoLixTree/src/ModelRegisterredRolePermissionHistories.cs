/*
 * Loads and caches the history versions of one parent data object, keyed by StampVersion. Init
 * stores the root and parent, and only when the collection is empty does GetMembers ask
 * m_Root.Data for the parent's history rows and have the factory build one entry per row. Entries
 * can be looked up by position, by exact stamp time or by version, and each lookup walks the
 * entries in the dictionary's own order.
 */
namespace AlnoLix.Tree
{
	/// <summary>Collectionhandler for ModelRegisterredRolePermissionHistory.</summary>
	public class ModelRegisterredRolePermissionHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// This collection seen through its IDictionary interface. DictionaryBase implements Add,
		/// Contains and Values explicitly, so they are reached through this field, which points at
		/// the collection itself.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ModelRegisterredRolePermissionHistories ()
		{
			m_diction = this;
		}

		public bool Contains(long key)
		{
			// Keys are int, so the long is cast. The range check stops a value such as 4294967297
			// from wrapping to 1 and matching version 1.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
			//can not be cleared
		}

		/// <summary>Initializes the member after creation.</summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root=root;
			if (Parent != null) m_Parent = Parent; 
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// Loads only an empty collection, so a second Init does not add the same versions
			// again; Add rejects repeated keys.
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
				// The parent's object type and its upper-cased identification select its history
				// rows. Rows for which the factory returns null are skipped.
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow dr in dt.Rows)
				{
					ModelRegisterredRolePermissionHistory member = CreateMember(dr);
					if (member != null) AddMemberToCollection(member);
				}
			}
			catch (System.Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(ModelRegisterredRolePermissionHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>Gets the element with the specified key. </summary>
		public ModelRegisterredRolePermissionHistory this[int index]
		{
			get
			{
				// Counts entries in hash-table enumeration order, not version order. A negative or
				// too-large index returns null.
				int ctr = -1;
                ModelRegisterredRolePermissionHistory retObj = null;
				foreach(ModelRegisterredRolePermissionHistory retObject in m_diction.Values)
				{
					ctr++;
					if (ctr == index) return retObject;
				}
				return null;
			}
		}

		private ModelRegisterredRolePermissionHistories.ModelRegisterredRolePermissionHistoriesEnumerator GetEnumerator()
		{
			return new ModelRegisterredRolePermissionHistories.ModelRegisterredRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>Gets the element with the specified time stamp.</summary>
		public ModelRegisterredRolePermissionHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private ModelRegisterredRolePermissionHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelRegisterredRolePermissionHistory obj = null;
			ModelRegisterredRolePermissionHistoriesEnumerator enm = GetEnumerator();
				while (enm.MoveNext())
				{
					obj = enm.Current;
					if (obj != null)
					{
						// DateTime.Equals compares ticks, so only an exact stamp matches. The
						// first match wins, and null means none was found.
						if (obj.StampTime.Equals(TimeStamp)) return obj;
					}
				}
			return null; // index out of range
		}

		/// <summary>Gets the element with the specified version.</summary>
		public ModelRegisterredRolePermissionHistory GetHistoryByVersion(int Version)
		{
			ModelRegisterredRolePermissionHistory obj = null;
			ModelRegisterredRolePermissionHistoriesEnumerator enm = GetEnumerator();
				while (enm.MoveNext())
				{
					obj = enm.Current;
					if (obj.StampVersion == Version) return obj;
				}
			return null; // not found
		}
	
		#region base member override
		protected internal ModelRegisterredRolePermissionHistory CreateMember(System.Data.DataRow dr)
		{
			//internal use only
			//creates and initializes a new member
			ModelRegisterredRolePermissionHistory retval = m_Root.Factory.CreateModelRegisterredRolePermissionHistory(m_Root,m_Parent);
			// Only the stamp columns are copied from the history row here.
			if (retval != null) retval.RefreshStamp(dr);
			return retval;
		}
		#endregion		

		#region Enumerator
		/// Not IEnumerable object, same as slow Dictionary.Enumerator but with sorting support for any object
		public class ModelRegisterredRolePermissionHistoriesEnumerator
		{
			private System.Collections.IEnumerator	baseEnumerator;
			public ModelRegisterredRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelRegisterredRolePermissionHistory Current
			{
				get 
				{
					object obj = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items, and Value is the history
					// object stored by AddMemberToCollection.
					return (ModelRegisterredRolePermissionHistory)((System.Collections.DictionaryEntry)obj).Value;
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
