using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Base class of every data collection of the tree: the members of one object type selected
	/// by a where clause (usually the parent's foreign key), with a trashcan of the members
	/// deleted and not yet checked in.
	/// </summary>
	public abstract class DataCollectionBase : ITreeBase, IEnumerable
	{
		/// <summary>Prefix of the column names in where clauses.</summary>
		protected internal const string WC_PREFIX = DataObjectBase.WC_PREFIX;

		/// <summary>Members keyed by their Guid identification.</summary>
		internal Hashtable m_diction = new Hashtable();

		/// <summary>The members keyed by their Guid identification, for derived collections.</summary>
		protected internal Hashtable Dictionary { get { return m_diction; } }
		/// <summary>Position to Guid of the members, in the order they were added.</summary>
		internal System.Collections.Generic.SortedList<int, Guid> m_orderlist = new System.Collections.Generic.SortedList<int, Guid>();
		/// <summary>Deleted members, keyed by Guid, until they are checked in or undeleted.</summary>
		internal Hashtable m_trashcan = new Hashtable();
		internal string m_WhereClause = string.Empty;
		internal bool m_isTrash;
		internal DataObjectBase m_Parent;
		internal bool m_isReadOnly;
		private DateTime m_TimeStamp;
		private bool m_OutOfDate;
		private bool m_Initialized;
		private Guid m_ID;
		private Root m_Root;

		protected internal DataCollectionBase(DataObjectBase Parent, bool ReadOnly)
		{
			m_Parent = Parent;
			m_isReadOnly = ReadOnly;
		}

		#region overridden by every collection
		public abstract string ObjectType();
		protected internal abstract DataObjectBase CreateMember(DataRow dr);
		internal abstract string IdentificationColumn();
		internal abstract bool MultipleParentType();
		internal abstract bool IsSsoMember();
		internal virtual bool CheckoutEnabled() { return true; }
		#endregion

		#region root and identification
		public Root Root()
		{
			return m_Root;
		}

		internal void Root(Root root)
		{
			m_Root = root;
		}

		internal void SetRoot(Root root)
		{
			m_Root = root;
		}

		public Guid Identification()
		{
			return m_ID;
		}

		internal void Identification(Guid ID)
		{
			m_ID = ID;
		}

		private DWDataProvider Data
		{
			get
			{
				DWDataProvider data = m_Root == null ? null : m_Root.Data;
				if (data == null)
					throw new NotLoggedInException();
				return data;
			}
		}
		#endregion

		#region properties
		public int Count
		{
			get
			{
				OnAccess();
				return m_diction.Count;
			}
		}

		public bool IsOutOfDate { get { return m_OutOfDate; } }
		public bool IsReadOnly { get { return m_isReadOnly; } }

		protected internal virtual string WhereClause
		{
			get { return m_WhereClause; }
			set { m_WhereClause = value; }
		}

		/// <summary>Enumerates DictionaryEntry items (key Guid, value the member).</summary>
		public IEnumerator GetEnumerator()
		{
			return m_diction.GetEnumerator();
		}
		#endregion

		#region contains
		public bool Contains(Guid key)
		{
			return m_diction.Contains(key);
		}

		public bool Contains(string key)
		{
			return m_diction.Contains(new Guid(key));
		}
		#endregion

		#region init and refresh
		/// <summary>Selects the members by the where clause and loads them (once).</summary>
		public void Init(string ParentWhereClause)
		{
			Init(ParentWhereClause, true);
		}

		/// <summary>
		/// Sets the where clause; load is false for the collection of a new parent, which has no
		/// rows yet.
		/// </summary>
		public void Init(string ParentWhereClause, bool load)
		{
			m_WhereClause = ParentWhereClause;
			if (load)
				InitializeCollection();
			else
				m_Initialized = true;
		}

		public void Init(string ParentWhereClause, bool load, bool throwException)
		{
			try
			{
				Init(ParentWhereClause, load);
			}
			catch (Exception)
			{
				if (throwException)
					throw;
			}
		}

		protected virtual bool InitializeCollection()
		{
			if (!m_Initialized && m_diction.Count == 0)
			{
				GetMembers();
				SetTimeStamp();
				m_Initialized = true;
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			DataTable dt = Data.SelectObjects(ObjectType(), m_WhereClause, string.Empty, false);
			foreach (DataRow dr in dt.Rows)
			{
				DataObjectBase member = CreateMember(dr);
				if (member != null && !m_diction.Contains(member.Identification()))
					AddMemberToCollection(member);
			}
			GetDeletedMembers();
		}

		/// <summary>Reads the members deleted in the repository and not yet checked in.</summary>
		private void GetDeletedMembers()
		{
			if (!CheckoutEnabled())
				return;
			DataTable dt = Data.SelectCheckedOutObjects(ObjectType(), ECheckoutType.eCOT_Check_Deleted, m_WhereClause, false);
			foreach (DataRow dr in dt.Rows)
			{
				DataObjectBase member = CreateMember(dr);
				if (member != null)
					m_trashcan[member.Identification()] = member;
			}
		}

		internal void CheckTimeStamp()
		{
			if (MultipleParentType() && m_Root != null && !m_isTrash
				&& m_Root.Cache.ObjectTypeIsTimeNewer(ObjectType(), m_TimeStamp))
			{
				Refresh(false);
			}
		}

		internal void SetTimeStamp()
		{
			m_TimeStamp = DateTime.Now;
		}

		protected void OnAccess()
		{
			if (m_OutOfDate)
				Refresh(true);
		}

		public void ForceRefresh()
		{
			if (!m_OutOfDate)
			{
				m_OutOfDate = true;
				foreach (DataObjectBase member in m_diction.Values)
					member.ForceRefresh();
			}
		}

		/// <summary>
		/// Reads the members anew: present ones are refreshed, new ones added, vanished ones
		/// dropped. A trash collection reads the deleted members.
		/// </summary>
		public bool Refresh(bool throwException = true)
		{
			try
			{
				DataTable dt = m_isTrash
					? Data.SelectCheckedOutObjects(ObjectType(), ECheckoutType.eCOT_Check_Deleted, m_WhereClause, false)
					: Data.SelectObjects(ObjectType(), m_WhereClause, string.Empty, false);
				Hashtable seen = new Hashtable();
				foreach (DataRow dr in dt.Rows)
				{
					Guid id = DWConvertion.ToGuid(dr[IdentificationColumn()]);
					DataObjectBase member = (DataObjectBase)m_diction[id];
					if (member != null)
					{
						if (!member.IsCheckedout || m_isTrash)
						{
							if (member.LazyLoaded())
								member.Refresh(true);
							else
								member.Refresh(dr);
						}
					}
					else
					{
						member = CreateMember(dr);
						if (member == null)
							continue;
						AddMemberToCollection(member);
					}
					seen[id] = member;
				}
				foreach (DataObjectBase member in new ArrayList(m_diction.Values))
				{
					if (!seen.Contains(member.Identification()) && !(member.IsNew && member.IsCheckedout))
						RemoveMember(member.Identification());
				}
				SetTimeStamp();
				m_OutOfDate = false;
				m_Initialized = true;
				return true;
			}
			catch (Exception)
			{
				if (throwException)
					throw;
			}
			return false;
		}

		internal void AddMemberToCollection(DataObjectBase Obj)
		{
			if (Obj.IsDeleted && !m_isTrash)
			{
				m_trashcan[Obj.Identification()] = Obj;
				return;
			}
			m_diction[Obj.Identification()] = Obj;
			if (!m_orderlist.ContainsValue(Obj.Identification()))
				m_orderlist.Add(m_orderlist.Count, Obj.Identification());
		}

		private void RemoveMember(Guid id)
		{
			m_diction.Remove(id);
			System.Collections.Generic.SortedList<int, Guid> order = new System.Collections.Generic.SortedList<int, Guid>();
			foreach (Guid value in m_orderlist.Values)
			{
				if (value != id)
					order.Add(order.Count, value);
			}
			m_orderlist = order;
		}

		/// <summary>Writes all members with their child collections; stops at the first failure.</summary>
		internal bool UpdateChilds(bool recursive, bool throwException)
		{
			foreach (DataObjectBase Obj in new ArrayList(m_diction.Values))
			{
				if (!Obj.UpdateWithChildCollections(recursive, throwException))
					return false;
			}
			return true;
		}

		/// <summary>Writes the members and the deleted ones of the trashcan.</summary>
		public bool Update(bool throwException)
		{
			if (!UpdateChilds(true, throwException))
				return false;
			foreach (DataObjectBase Obj in new ArrayList(m_trashcan.Values))
			{
				if (Obj.IsCheckedout && !Obj.Update(throwException))
					return false;
			}
			return true;
		}

		public bool Update()
		{
			return Update(true);
		}

		internal void UnloadLazyProperties(bool recursive)
		{
			foreach (DataObjectBase Obj in m_diction.Values)
				Obj.UnloadLazyProperties(recursive);
		}
		#endregion

		#region trashcan
		/// <summary>
		/// Moves a deleted member into the trashcan; a new one that was never written is dropped.
		/// </summary>
		protected internal bool Terminate(Guid guid, bool AlsoTrashCan)
		{
			if (m_isReadOnly && !m_isTrash || guid == Guid.Empty)
				return false;
			DataObjectBase o = (DataObjectBase)m_diction[guid];
			if (o != null)
			{
				if (!o.IsNew && !o.IsCheckedout)
					return false;
				if (!o.IsNew || o.IsDeleted)
					m_trashcan[guid] = o;
				RemoveMember(guid);
				return true;
			}
			if (AlsoTrashCan && m_trashcan.Contains(guid))
			{
				m_trashcan.Remove(guid);
				return true;
			}
			return false;
		}

		/// <summary>Puts a member of the trashcan back into the collection.</summary>
		protected internal bool Undelete(Guid guid)
		{
			DataObjectBase o = (DataObjectBase)(m_trashcan[guid] ?? m_diction[guid]);
			if (o == null || o.IsDeleted)
				return false;
			m_trashcan.Remove(guid);
			if (m_isTrash)
				RemoveMember(guid);
			else
				AddMemberToCollection(o);
			return true;
		}

		public void UndeleteAll()
		{
			foreach (DataObjectBase member in new ArrayList(m_isTrash ? m_diction.Values : m_trashcan.Values))
				member.Undelete();
		}
		#endregion
	}
}
