/*
 * Loads and holds the stored history versions of one parent object, keyed by each history's
 * StampVersion in the Hashtable behind DictionaryBase. Init sets the root and parent. While the
 * collection is empty, GetMembers asks the root's Data layer for the parent's history rows and
 * turns each row into a history through the root's factory. Lookups by enumeration position, by
 * exact stamp time and by version are all linear walks over the typed enumerator.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// AuthorizationObjectRepositoryRoleHistories contains AuthorizationObjectRepositoryRoleHistories objects
	/// </summary>
	public class AuthorizationObjectRepositoryRoleHistories : DictionaryBase
	{
		#region Internally Used Members
		/// <summary>
		/// Set to this instance, so Add and Contains go through DictionaryBase's IDictionary
		/// implementation.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// do not use the default constructor (internal use)
		/// </summary>
		internal AuthorizationObjectRepositoryRoleHistories()
		{
			m_diction = this;
		}
	
		public bool Contains(long key)
		{
			// The range check keeps the int cast exact. A key of 4294967297 gives false instead of
			// wrapping to 1 and matching version 1.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		
		/// <summary>
		/// Hides DictionaryBase.Clear and does nothing, so entries stay and a later Init does not
		/// reload.
		/// </summary>
		public void Clear()
		{
		}

		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root   = root;
			// A null Parent keeps any parent set earlier.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// Loads only while empty, so repeated Init calls keep the first load. The return value
			// tells whether a load was attempted.
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}
		private void GetMembers()
		{
			try
			{
				// Needs Init to have set both a root and a parent. The parent's identification is
				// passed as an upper-case string.
				DataTable dt   = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),
					m_Parent.Identification().ToString().ToUpper());

				AuthorizationObjectRepositoryRoleHistory member;
				foreach(System.Data.DataRow dr in dt.Rows)
				{
					member = this.CreateMember(dr);
					if (member != null)
					{
						// Entries are keyed by StampVersion. A second row with the same version
						// makes Hashtable.Add throw ArgumentException, which ends the load with
						// the earlier rows kept.
						AddMemberToCollection(member);
					}
				}
			}
			catch (Exception)
			{
				throw;
			}
		}
		#endregion		
		internal void AddMemberToCollection(AuthorizationObjectRepositoryRoleHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}


		#region ICollection Members
		/// <summary>
		/// iterates over all AuthorizationObjectRepositoryRoleHistory objects
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public AuthorizationObjectRepositoryRoleHistory this[int index]
		{
			get
			{
				// Positions follow Hashtable enumeration order, which is not sorted by version. A
				// negative or too-large index returns null.
				int i = -1;
				AuthorizationObjectRepositoryRoleHistory child = null;
				AuthorizationObjectRepositoryRoleHistoriesEnumerator enumerator = this.GetEnumerator();
				while (enumerator.MoveNext())
				{
					i++;
					child = enumerator.Current;
					if (i == index)
					{
						return child;
					}
				}
				return null;
			}
		}
		
		/// <summary>
		/// GetEnumerator
		/// </summary>
		/// <returns></returns>
		private AuthorizationObjectRepositoryRoleHistoriesEnumerator GetEnumerator()
		{
			// Private and hiding the public base enumerator. Its items are DictionaryEntry pairs
			// that the nested enumerator unwraps.
			return new AuthorizationObjectRepositoryRoleHistoriesEnumerator(base.GetEnumerator());
		}

		public AuthorizationObjectRepositoryRoleHistory this[System.DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}
		
		private AuthorizationObjectRepositoryRoleHistory TimeStamp(System.DateTime TimeStamp)
		{
			// Returns the first history whose StampTime equals the argument exactly. DateTime
			// equality compares ticks, so a value one tick off finds nothing.
			AuthorizationObjectRepositoryRoleHistory child = null;

			AuthorizationObjectRepositoryRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				child = enumerator.Current;
				if (child != null)
				{
					if (child.StampTime.Equals(TimeStamp))
					{
						return child;
					}
				}
			}
			return null;
		}

		public AuthorizationObjectRepositoryRoleHistory GetHistoryByVersion(int Version)
		{
			AuthorizationObjectRepositoryRoleHistory retObj = null;

			// Walks every entry instead of using the version key directly, and returns null when
			// no entry has that version.
			AuthorizationObjectRepositoryRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				retObj = enumerator.Current;
				if (retObj.StampVersion == Version)
				{
					return retObj;
				}
			}

			return null;
		}
		#endregion

		#region Operators
		protected internal AuthorizationObjectRepositoryRoleHistory CreateMember(DataRow dr)
		{
			// Each history receives the root and parent, and RefreshStamp fills it from the row. A
			// null factory result is passed back for GetMembers to skip.
			AuthorizationObjectRepositoryRoleHistory hisObj = m_Root.Factory.CreateAuthorizationObjectRepositoryRoleHistory(m_Root, m_Parent);
			if (hisObj != null)
			{
				hisObj.RefreshStamp(dr);
			}
			return hisObj;
		}

		#endregion




		#region Enumerator
		/// <summary>
		/// AuthorizationObjectRepositoryRoleHistoriesEnumerator
		/// </summary>
		public class AuthorizationObjectRepositoryRoleHistoriesEnumerator
		{
			#region Private Members
			private IEnumerator baseEnumerator;
		
			public AuthorizationObjectRepositoryRoleHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			#endregion

			#region IEnumerator like properties/methods
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			/// <summary>
			/// returns the next AuthorizationObjectRepositoryRoleHistory
			/// </summary>
			public AuthorizationObjectRepositoryRoleHistory Current
			{
				get
				{
					object objDE = baseEnumerator.Current;
					// Valid only after MoveNext has returned true.
					return (AuthorizationObjectRepositoryRoleHistory) ((System.Collections.DictionaryEntry)objDE).Value;
				}
			}
		
			/// <summary>
			/// resets the internal base enumerator
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
			#endregion
		}
		#endregion
	}
}
