/*
 * Collects the history versions of one parent data object, keyed by StampVersion. Init records the
 * root and parent and loads only if nothing is loaded yet: m_Root.Data returns one history row per
 * version, and the factory builds each entry and fills its stamp. Lookups by position, by stamp
 * time or by version all walk the entries one by one.
 */
namespace AlnoLix.Tree
{
	/// <summary>Collectionhandler for ModelRoleSettingHistory.</summary>
	public class ModelRoleSettingHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// This instance viewed as IDictionary. The cast is needed because DictionaryBase
		/// implements Add, Contains and Values explicitly.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ModelRoleSettingHistories ()
		{
			m_diction = this;
		}

		public bool Contains(long key)
		{
			// The range check runs before the int cast, because 2147483648 would otherwise wrap to
			// int.MinValue instead of reporting false.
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
			// A null Parent keeps any parent set earlier; GetMembers uses both fields.
			if (Parent != null) m_Parent = Parent; 
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			if (Count == 0)
			{
				// Returns true when it loaded and false when entries were already present. Loading
				// twice would repeat keys, which Add rejects.
				GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow dr in dt.Rows)
				{
					ModelRoleSettingHistory member = CreateMember(dr);
					if (member != null) AddMemberToCollection(member);
				}
			}
			catch (System.Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(ModelRoleSettingHistory Obj)
		{
			// The version number is the key, so two rows with the same StampVersion make Add throw
			// ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>Gets the element with the specified key. </summary>
		public ModelRoleSettingHistory this[int index]
		{
			get
			{
				// Position follows hash-table enumeration, not version order. Out-of-range and
				// negative indexes return null.
				int ctr = -1;
                ModelRoleSettingHistory retObj = null;
				foreach(ModelRoleSettingHistory retObject in m_diction.Values)
				{
					ctr++;
					if (ctr == index) return retObject;
				}
				return null;
			}
		}

		private ModelRoleSettingHistories.ModelRoleSettingHistoriesEnumerator GetEnumerator()
		{
			return new ModelRoleSettingHistories.ModelRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>Gets the element with the specified time stamp.</summary>
		public ModelRoleSettingHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private ModelRoleSettingHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelRoleSettingHistory obj = null;
			ModelRoleSettingHistoriesEnumerator enm = GetEnumerator();
				while (enm.MoveNext())
				{
					obj = enm.Current;
					if (obj != null)
					{
						if (obj.StampTime.Equals(TimeStamp)) return obj;
					}
				}
			return null; // index out of range
		}

		/// <summary>Gets the element with the specified version.</summary>
		public ModelRoleSettingHistory GetHistoryByVersion(int Version)
		{
			ModelRoleSettingHistory obj = null;
			ModelRoleSettingHistoriesEnumerator enm = GetEnumerator();
				while (enm.MoveNext())
				{
					obj = enm.Current;
					// Compares each entry's version in turn and returns the first equal one, or
					// null if none matches.
					if (obj.StampVersion == Version) return obj;
				}
			return null; // not found
		}
	
		#region base member override
		protected internal ModelRoleSettingHistory CreateMember(System.Data.DataRow dr)
		{
			//internal use only
			//creates and initializes a new member
			ModelRoleSettingHistory retval = m_Root.Factory.CreateModelRoleSettingHistory(m_Root,m_Parent);
			// Fills only the stamp from the history row.
			if (retval != null) retval.RefreshStamp(dr);
			return retval;
		}
		#endregion		

		#region Enumerator
		/// Not IEnumerable object, same as slow Dictionary.Enumerator but with sorting support for any object
		public class ModelRoleSettingHistoriesEnumerator
		{
			private System.Collections.IEnumerator	baseEnumerator;
			public ModelRoleSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelRoleSettingHistory Current
			{
				get 
				{
					object obj = baseEnumerator.Current;
					// Each base item is a DictionaryEntry, and its Value is the stored history.
					return (ModelRoleSettingHistory)((System.Collections.DictionaryEntry)obj).Value;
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
