/*
 * Keeps the history entries of one parent object in this DictionaryBase, keyed by StampVersion.
 * Init stores the root and parent and then loads the entries only while the collection is empty.
 * Loading calls SelectHistoryIDs with the parent's object type and its upper-case Guid string, and
 * CreateMember builds each entry from a row through the root factory. Lookups by position, time
 * stamp or version each walk the whole enumeration.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for AleaRoleHistories.
	/// </summary>
	public class AleaRoleHistories : System.Collections.DictionaryBase
	{
		#region Constructors and Initializers
		internal AleaRoleHistories():base()
		{
			// m_diction refers to this object, so entries added through it land in the
			// DictionaryBase's own storage.
			m_diction = this;
		}

		public bool Contains(long key)
		{
			// The range check lets the long be cast to int without losing bits; for example
			// 5000000000 returns false at once.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}

		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps the previous m_Parent, which GetMembers then uses.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// A collection that already holds entries is not reloaded.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}
		#endregion

		#region Private Member

		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		// ... fill all members in m_diction, just as this method is called
		private void GetMembers()
		{
			try
			{
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					AleaRoleHistory Obj = CreateMember(dr);
					if (Obj != null)
					{
						this.AddMemberToCollection(Obj);
					}
				}
			}
			catch(Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(AleaRoleHistory Obj)
		{
			// A second entry with the same StampVersion throws, because the dictionary refuses
			// duplicate keys.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion

		#region public Index
		public AleaRoleHistory this[int index]
		{
			get
			{
				// The position follows the dictionary's enumeration order, which need not match
				// version order.
				int i = -1;
				AleaRoleHistory currentobj = null;
				AleaRoleHistoriesEnumerator enumerator = this.GetEnumerator();
				while (enumerator.MoveNext())
				{
					i++;
					currentobj = enumerator.Current;
					if (i == index) return currentobj;
				}
				return null;
			}
		}

		new private AleaRoleHistoriesEnumerator GetEnumerator()
		{
			return new AleaRoleHistoriesEnumerator(base.GetEnumerator());
		}

		public AleaRoleHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}

		private AleaRoleHistory TimeStamp(DateTime TimeStamp)
		{
			AleaRoleHistory obj = null;
			AleaRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj != null)
				{
					// Only an exactly equal DateTime matches; a time that differs in any tick
					// returns null.
					if (obj.StampTime.Equals(TimeStamp)) return obj;
				}
			}
			return null;
		}
		#endregion

		#region public methods
		public AleaRoleHistory GetHistoryByVersion(int Version)
		{
			AleaRoleHistory obj = null;
			AleaRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj.StampVersion == Version) return obj;
			}
			return null;
		}
		#endregion

		#region CreateMember
		protected internal AleaRoleHistory CreateMember(DataRow dr)
		{
			AleaRoleHistory obj = m_Root.Factory.CreateAleaRoleHistory(m_Root, m_Parent);
			if (obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}
		#endregion

		#region Enumerator
		public class AleaRoleHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			#region -- constructors --
			public AleaRoleHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			#endregion
			#region -- methodes --
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public AleaRoleHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (AleaRoleHistory)((DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
			#endregion
		}
		#endregion

	} // end of collection
}
