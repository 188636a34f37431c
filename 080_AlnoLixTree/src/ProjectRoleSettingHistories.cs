using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds the saved versions of one parent object, keyed by StampVersion; it is filled once from
	/// the history table when Init is called.
	/// </summary>
	public class  ProjectRoleSettingHistories : DictionaryBase 
	{
		#region MEMBERS
		IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;
		#endregion

		#region CONSTRUCTOR
		internal ProjectRoleSettingHistories()
		{
			// DictionaryBase's IDictionary methods are explicit, so the collection reaches them
			// through m_diction, itself seen as IDictionary.
			m_diction = this;
		}
		#endregion

		/// <summary>
		/// The key is a version number, the same value AddMemberToCollection stores under, not an
		/// ID.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}

		#region DATA LOADING
		public void Init(Root root, DataObjectBase Parent) 
		{
			m_Root = root;
			if(Parent != null)
				m_Parent = Parent;
			// Loading only happens while the collection is empty, so a second Init call leaves the
			// loaded versions as they are.
			InitializeCollection();
		}

		protected virtual bool InitializeCollection() 
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		void GetMembers() 
		{
			try 
			{
                // History rows are selected by the parent's type and its ID in upper case, so the
                // parent must be set before this runs.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                ProjectRoleSettingHistory member;
                foreach (DataRow dr in dt.Rows)
                {
                    member = CreateMember(dr);
                    if (member != null)
                    {
                        AddMemberToCollection(member);
                    }
                }
			} 
			catch (Exception Exc) 
			{
				throw Exc;
			}
		}
		#endregion DATA LOADING

		#region Members adding, removing, changing

		internal void AddMemberToCollection(ProjectRoleSettingHistory Obj)
		{
			// Two rows with the same StampVersion make Add throw, and GetMembers passes that
			// exception on.
			this.m_diction.Add(Obj.StampVersion, Obj);
		}

		#region Indexer (works like an array)
		/// <summary>
		/// Returns the object with the specified index.
		/// </summary>
		/// <param name="index">The zero-based index (Meaning:
		/// if there are three objects in the collection, it is not the objectIDs
		/// that are 0, 1, and 2, it's the first, second, and third objects in the 
		/// collection that are 0, 1 and 2. And the first object in the collection is not
		/// necessarily the object with the lowest ID or contrarily with the biggest ID.
		/// It depends on the sort expression that is set for the collection.</param>
		public ProjectRoleSettingHistory this[int index] 
		{
			get 
			{
				int i = -1;
				ProjectRoleSettingHistory member = null;
				// Positions follow the enumeration order of the underlying table, so index 0 is
				// not necessarily the oldest version; an index past the end or below zero gives
				// null.
				ProjectRoleSettingHistoriesEnumerator e = GetEnumerator();
				while (e.MoveNext()) 
				{
					i++;
					member = e.Current;
					if (i == index)	return member;
				}
				return null;
			}
		}

		/// <summary>
		/// Gets the enumerator for this collection
		/// </summary>
		/// <returns>The enumerator for this object collection</returns>
        private ProjectRoleSettingHistoriesEnumerator GetEnumerator()
		{
            return new ProjectRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}

		public class ProjectRoleSettingHistoriesEnumerator 
		{
			System.Collections.IEnumerator baseEnumerator;
			public ProjectRoleSettingHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// The object at the current position of the enumerator. 
			/// </summary>
			public ProjectRoleSettingHistory Current
			{
				get 
				{
					object current = this.baseEnumerator.Current;
					DictionaryEntry de = (DictionaryEntry)current;
					return (ProjectRoleSettingHistory)de.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		/// <summary>
		/// Returns the object with the specified DateTime value.
		/// </summary>
		/// <param name="Index">The DateTime value</param>
		public ProjectRoleSettingHistory this[DateTime Index] 
		{
			get 
			{
				return TimeStamp(Index);
			}
		}
		private ProjectRoleSettingHistory TimeStamp(DateTime TimeStamp) 
		{
			ProjectRoleSettingHistory member = null;
			ProjectRoleSettingHistoriesEnumerator e = GetEnumerator();
			while (e.MoveNext()) 
			{
				member = e.Current;
				if (member != null)
				{
					// Equals on DateTime compares ticks, so the value must match the stored stamp
					// exactly, down to fractions of a second.
					if (member.StampTime.Equals(TimeStamp)) 
						return member;
				}
			}
			return null;
		}
		/// <summary>
		/// Returns the object with the specified version number.
		/// </summary>
		/// <param name="Version">The version number</param>
		public ProjectRoleSettingHistory GetHistoryByVersion(int Version)
		{
			ProjectRoleSettingHistory Hist = null;
			ProjectRoleSettingHistoriesEnumerator e = GetEnumerator();
			while (e.MoveNext()) 
			{
				Hist = e.Current;
				// Every entry was stored only after a null check, so Hist is never null here.
				if (Hist.StampVersion == Version) 
					return Hist;
			}
			return null;
		}
		#endregion

		protected internal ProjectRoleSettingHistory CreateMember(DataRow dr)
		{
            // The factory may return null, and a null member is skipped by GetMembers instead of
            // being added.
            ProjectRoleSettingHistory member = m_Root.Factory.CreateProjectRoleSettingHistory(m_Root, m_Parent);
			if (member != null)
				member.RefreshStamp(dr);
			return member;
		}

		#endregion Members adding, removing, changing
	}
}
