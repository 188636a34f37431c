using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds the saved versions of one cube attribute, keyed by StampVersion; it is filled once
	/// from the history table when Init is called.
	/// </summary>
	public class  ProjectCubeAttributeHistories : DictionaryBase 
	{
		#region MEMBERS
		IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;
		#endregion

		#region CONSTRUCTOR
		internal ProjectCubeAttributeHistories()
		{
			// DictionaryBase's IDictionary methods are explicit, so the collection reaches them
			// through m_diction, itself seen as IDictionary.
			m_diction = this;
		}
		#endregion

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
			InitializeCollection();
		}

		/// <summary>
		/// Loading only happens while the collection is empty, so a second Init call leaves the
		/// loaded versions as they are.
		/// </summary>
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

                ProjectCubeAttributeHistory member;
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

		internal void AddMemberToCollection(ProjectCubeAttributeHistory Obj)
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
		public ProjectCubeAttributeHistory this[int index] 
		{
			get 
			{
				int i = -1;
				ProjectCubeAttributeHistory member = null;
				// Positions follow the enumeration order of the underlying table and not the
				// version order; an index out of range gives null.
				ProjectCubeAttributeHistoriesEnumerator e = GetEnumerator();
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
        private ProjectCubeAttributeHistoriesEnumerator GetEnumerator()
		{
            return new ProjectCubeAttributeHistoriesEnumerator(base.GetEnumerator());
		}

		public class ProjectCubeAttributeHistoriesEnumerator 
		{
			System.Collections.IEnumerator baseEnumerator;
			public ProjectCubeAttributeHistoriesEnumerator(IEnumerator baseEnum)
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
			public ProjectCubeAttributeHistory Current
			{
				get 
				{
					object current = this.baseEnumerator.Current;
					DictionaryEntry de = (DictionaryEntry)current;
					return (ProjectCubeAttributeHistory)de.Value;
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
		public ProjectCubeAttributeHistory this[DateTime Index] 
		{
			get 
			{
				return TimeStamp(Index);
			}
		}
		private ProjectCubeAttributeHistory TimeStamp(DateTime TimeStamp) 
		{
			ProjectCubeAttributeHistory member = null;
			ProjectCubeAttributeHistoriesEnumerator e = GetEnumerator();
			while (e.MoveNext()) 
			{
				member = e.Current;
				if (member != null)
				{
					// Equals on DateTime compares ticks, so the value must match the stored stamp
					// exactly.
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
		public ProjectCubeAttributeHistory GetHistoryByVersion(int Version)
		{
			ProjectCubeAttributeHistory Hist = null;
			ProjectCubeAttributeHistoriesEnumerator e = GetEnumerator();
			while (e.MoveNext()) 
			{
				Hist = e.Current;
				if (Hist.StampVersion == Version) 
					return Hist;
			}
			return null;
		}
		#endregion

		protected internal ProjectCubeAttributeHistory CreateMember(DataRow dr)
		{
            // The factory may return null, and a null member is skipped by GetMembers.
            ProjectCubeAttributeHistory member = m_Root.Factory.CreateProjectCubeAttributeHistory(m_Root, m_Parent);
			if (member != null)
				member.RefreshStamp(dr);
			return member;
		}

		#endregion Members adding, removing, changing
	}
}
