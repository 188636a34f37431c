using System;
using System.Data;
using System.Collections;
namespace AlnoLix.Tree
{
	
	///<summary>A collection of SsoRoleHistory objects.</summary>
	/// <seealso cref="AlnoLix.Tree.SsoRoleHistory"/>
	public class SsoRoleHistories : DictionaryBase
	{
		/// <summary>
		/// Points at this same instance, so entries added through it land in the DictionaryBase
		/// store that Count and the base enumerator read.
		/// </summary>
		private IDictionary m_diction;

		private Root m_Root;

		/// <summary>
		/// Keyed by StampVersion, so a second history with the same version makes the dictionary
		/// Add throw.
		/// </summary>
		internal void AddMemberToCollection(SsoRoleHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}

		private DataObjectBase m_Parent;
		
		/// <summary>
		/// Starts empty. Members are loaded only when Init is called.
		/// </summary>
		internal SsoRoleHistories()
        {
            m_diction = this;
		}

		/// <summary>判断Collection中是否含指定key的host</summary>
		public bool Contains(long key)
		{
			return  key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>clear this collection content</summary>
		public void Clear()
		{
		}

		/// <summary>
		/// initialize the collections when they are first accessed.
		/// </summary>
		/// <param name="root">collection's rootobject</param>
		/// <param name="Parent">PObject</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			// The root is kept for later factory and data calls. The parent is needed by
			// GetMembers, which reads its type and id.
			m_Root = root;
			if(Parent is DataObjectBase)
				m_Parent = Parent;
			// Loads from the store only if the collection is still empty, so calling Init again
			// does not duplicate rows.
			InitializeCollection();
		}

		/// <summary>
		/// called when the data collection is first accessed.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Any existing member blocks the reload, so a partly filled collection is never topped
			// up from the store.
			if(Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>Populate collection with member data.</summary>
		private void GetMembers()
		{
			try
			{
				// The parent id goes to the query upper-cased, as a GUID string.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
					SsoRoleHistory member = CreateMember(dr);
					// A null from the factory is skipped rather than stored.
					if(member != null)
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch(Exception e)
			{
				throw(e);
			}
		}

		///<summary>Index by position</summary>
		public SsoRoleHistory this[int index]
		{
			get
			{
				// Position follows hashtable enumeration order, not version order. A negative or
				// too-large index returns null.
				int i = -1;
				SsoRoleHistory member = null;
				SsoRoleHistoriesEnumerator enm =  GetEnumerator();
				while(enm.MoveNext())
				{
					i++;
					member = enm.Current;
					if(i == index)
					{
						return member;
					}
				}
				return null;
			}
		}

		/// <summary>
		/// Get an enumerator that can iterate through Collection.
		/// </summary>
		private SsoRoleHistoriesEnumerator GetEnumerator()
		{
			return new SsoRoleHistoriesEnumerator(base.GetEnumerator());
		}

		///<summary>按Stamp Creating Time 取一个指定的host</summary>
		public SsoRoleHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>按时间点搜索,返回时间相同的stamp</summary>
		private SsoRoleHistory TimeStamp(DateTime TimeStamp)
		{
			SsoRoleHistory member = null;
			SsoRoleHistoriesEnumerator enm =  GetEnumerator();
			while(enm.MoveNext())
			{
				member = enm.Current;
				if(member!=null)
				{
					// Exact DateTime equality, down to the tick. The first match in enumeration
					// order wins.
					if(member.StampTime.Equals(TimeStamp))
					{
						return member;
					}
				}
			}
			return null;
		}

		/// <summary>按版本号搜索,返回该版本的stamp</summary>
		public SsoRoleHistory GetHistoryByVersion(int Version)
		{
			SsoRoleHistory member = null;
			SsoRoleHistoriesEnumerator enm =  GetEnumerator();
			while(enm.MoveNext())
			{
				member = enm.Current;
				// Linear scan over every entry. Returns null when no entry has this version.
				if(member.StampVersion == Version)
				{
					return member;
				}
			}
			return null;
		}

		/// <summary>Factory for creating new DataMembers from you dr.</summary>
		protected internal SsoRoleHistory CreateMember(DataRow dr)
		{
			SsoRoleHistory member = m_Root.Factory.CreateSsoRoleHistory(m_Root, m_Parent);

			if(member != null)
			{
				// Only a non-null history is filled from the row; the null is still returned to
				// the caller.
				member.RefreshStamp(dr);
			}
			return member;
		}

		/// <summary>the Enumerator of the SsoRoleHistories</summary>
		public class SsoRoleHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <summary>constructor</summary>
			public SsoRoleHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>move to next member in collection</summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>Gets element at current position.</summary>
			public SsoRoleHistory Current
			{
				get
				{
					
					object obj = baseEnumerator.Current;
					// Base entries are DictionaryEntry pairs. The value is the history and the key
					// is its version.
					return (SsoRoleHistory)(((System.Collections.DictionaryEntry)obj).Value);
				}
			}

			/// <summary>Resets enumerator to beginning.</summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
