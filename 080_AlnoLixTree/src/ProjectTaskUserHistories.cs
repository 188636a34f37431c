/*
 * Holds the saved history entries of one parent data object in a DictionaryBase, keyed by stamp
 * version. Init stores the root and parent and loads rows from the root's data layer only while
 * the collection is empty. Each row becomes a history member through the root's factory. Lookups
 * by position, time stamp or version each walk the entries through a typed enumerator, so each
 * lookup is a linear scan.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ProjectTaskUserHistories : DictionaryBase 
	{
		/// <summary>
		/// Points at this instance as IDictionary, because DictionaryBase implements that interface
		/// explicitly and Add and Contains are reachable only through it.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent; 
		internal ProjectTaskUserHistories()
		{
			m_diction = this;
		}
		
		/// <summary>
		/// Keys are stored as int, so a long outside the int range cannot be present. The range
		/// test also keeps the cast from wrapping: 4294967297 would otherwise become 1.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
			return;
		}

		/// <summary>
		/// A null Parent keeps any earlier parent. The first load needs a non-null parent, because
		/// GetMembers dereferences it.
		/// </summary>
		public void Init(Root root,DataObjectBase Parent)
		{
			m_Root = root;
			if(Parent != null)
			{
				m_Parent = Parent;
			}
			this.InitializeCollection();
		}
		
		protected virtual bool InitializeCollection()
		{
			// A collection that already holds entries is not reloaded, and the method then returns
			// false.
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
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				foreach (DataRow dr in dt.Rows)
				{
					ProjectTaskUserHistory member = CreateMember(dr);
					if(member != null)
					{
						AddMemberToCollection(member);
					}
				}

			} 
			catch (Exception e) 
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(ProjectTaskUserHistory Obj)
		{
			// The stamp version is the key, so adding a second entry with the same version makes
			// the underlying Hashtable throw ArgumentException.
			m_diction.Add(Obj.StampVersion,Obj);
		}

		/// <summary>
		/// Returns the member at the specified position within the collection.
		/// </summary>
		/// <remarks>
		/// Note that positions within collections can change at any time (in multi-user environments).
		/// However, this indexer is convenient for enumerating a collection without using foreach.
		/// </remarks>
		public ProjectTaskUserHistory this[int index] 
		{
			get 
			{
				// The position follows the hash table's enumeration order, not version order. An
				// index below zero, or at or above Count, returns null.
				int i = -1;
				ProjectTaskUserHistory retval = null;
				ProjectTaskUserHistories.ProjectTaskUserHistoriesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					i++;
					retval = enumerator.Current;
					if (i == index)
						return retval;
				}

				return null;
			}
		}

		private ProjectTaskUserHistoriesEnumerator GetEnumerator()
		{
			{
				return new ProjectTaskUserHistoriesEnumerator(base.GetEnumerator());
			}
		}

		/// <summary>
		/// Returns the member with the specified time stamp.
		/// </summary>
		public ProjectTaskUserHistory this[DateTime Index] 
		{
			get 
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>
		/// Matches the exact DateTime value, ticks included, and returns the first equal stamp
		/// found.
		/// </summary>
		private ProjectTaskUserHistory TimeStamp(DateTime TimeStamp)
		{
			ProjectTaskUserHistory retVal = null;
			ProjectTaskUserHistories.ProjectTaskUserHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;
				if(retVal != null)
				{
					if (retVal.StampTime.Equals(TimeStamp))
						return retVal;
				}
			}

			return null;
		}

		public ProjectTaskUserHistory GetHistoryByVersion(int Version)
		{
			ProjectTaskUserHistory retVal = null;
			ProjectTaskUserHistories.ProjectTaskUserHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;
				if (retVal.StampVersion == Version)
					return retVal;
			}

			return null;
		}

		protected internal ProjectTaskUserHistory CreateMember(DataRow dr)
		{
			// The factory builds a history bound to the root and parent, and RefreshStamp then
			// fills it from the row.
			ProjectTaskUserHistory retval = m_Root.Factory.CreateProjectTaskUserHistory(m_Root,m_Parent);
			if (retval != null)
				retval.RefreshStamp(dr);
			return retval;			
		}


		public class ProjectTaskUserHistoriesEnumerator
		{
			public ProjectTaskUserHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ProjectTaskUserHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ProjectTaskUserHistory) ((DictionaryEntry) current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
			private IEnumerator baseEnumerator;

		}
	}
}
