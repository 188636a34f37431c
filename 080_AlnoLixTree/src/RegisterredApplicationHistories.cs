/*
 * Keeps one parent object's history entries in a DictionaryBase keyed by each entry's
 * StampVersion. Init stores the root and parent, and loads rows from SelectHistoryIDs only while
 * the collection is empty, building each entry through the root's factory and RefreshStamp.
 * Lookups by position, timestamp or version scan the dictionary with a typed enumerator that
 * unwraps each DictionaryEntry value.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
		public class RegisterredApplicationHistories : DictionaryBase
		{
			/// <summary>
			/// This instance viewed as IDictionary, so Add and Contains go through DictionaryBase's
			/// explicit IDictionary members.
			/// </summary>
			private IDictionary m_diction;
			private Root	m_Root;
			private DataObjectBase	m_Parent;

			internal RegisterredApplicationHistories()
			{
				m_diction = this;
			}

			public bool Contains(long key)
			{
				// The range test runs before the cast because the cast would wrap: without it,
				// 4294967297 would be looked up as key 1.
				return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
			}

			public void Clear()
			{
			}

			public void Init(Root root, DataObjectBase Parent)
			{
				m_Root = root;
				// A null Parent keeps whatever parent an earlier Init set.
				if (Parent!=null)
				{
					m_Parent = Parent;
				}
				InitializeCollection();
			}

			protected virtual bool InitializeCollection()
			{
				// Rows load only into an empty collection, so a second Init does not add them
				// again, which Add would reject by key.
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
					// The parent's object type and its upper-cased identification text select the
					// history rows.
					DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
					RegisterredApplicationHistory objMember;
					foreach (DataRow dr in dt.Rows)
					{
						objMember = CreateMember(dr);
						if (objMember != null)
							AddMemberToCollection(objMember);
					}

				}
				catch (Exception ex)
				{
					throw ex;
				}
			}

			internal void AddMemberToCollection(RegisterredApplicationHistory Obj)
			{
				// Entries are keyed by StampVersion, so two rows with the same version make this
				// Add throw.
				m_diction.Add(Obj.StampVersion,Obj);
			}

			#region Public Indexers

			public RegisterredApplicationHistory this[ int index]
			{
				get
				{
					// Position follows the hashtable's enumeration order, not load order; any
					// index out of range, negatives included, returns null.
					int i = -1;
					RegisterredApplicationHistory Obj = null;
					RegisterredApplicationHistoriesEnumerator Enum = GetEnumerator();
					while (Enum.MoveNext())
					{
						i++;
						Obj = Enum.Current;
						if (i == index)
						{
							return Obj;
						}
					}

					return null;
				}
			}

			private RegisterredApplicationHistoriesEnumerator GetEnumerator()
			{
				return new RegisterredApplicationHistoriesEnumerator(base.GetEnumerator());
			}
			public RegisterredApplicationHistory this[DateTime Index]
			{
				get
				{
					return TimeStamp(Index);
				}
			}
			#endregion
		
			#region Private methods

			/// <summary>
			/// Linear scan that returns the first entry whose StampTime equals the argument, or
			/// null when none does.
			/// </summary>
			private RegisterredApplicationHistory TimeStamp(DateTime TimeStamp)
			{
				RegisterredApplicationHistory Obj = null;
				RegisterredApplicationHistoriesEnumerator Enum = GetEnumerator();
				while (Enum.MoveNext())
				{
					Obj = Enum.Current;
					if (Obj != null)
					{
						if (Obj.StampTime.Equals(TimeStamp))
						{
							return Obj;
						}
					}
				}
				return null;
			}

			public RegisterredApplicationHistory GetHistoryByVersion(int Version)
			{
				RegisterredApplicationHistory Obj = null;
				RegisterredApplicationHistoriesEnumerator Enum = GetEnumerator();
				while (Enum.MoveNext())
				{
					Obj = Enum.Current;
					if (Obj.StampVersion==Version)
					{
						return Obj;
					}
				}
				return null;
			}

			protected internal RegisterredApplicationHistory CreateMember(DataRow dr)
			{
                // The factory gets the root and parent; RefreshStamp fills the entry from the row
                // only when the factory returned one.
                RegisterredApplicationHistory objMember = m_Root.Factory.CreateRegisterredApplicationHistory(m_Root,m_Parent);
				if (objMember!=null)
				{
					objMember.RefreshStamp(dr);
				}
                return objMember;
            }

			#endregion

			#region Public Classes


		public class RegisterredApplicationHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			public RegisterredApplicationHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public RegisterredApplicationHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Each base item is a DictionaryEntry whose value is cast, so a value of
					// another type would throw here.
					return (RegisterredApplicationHistory) ((DictionaryEntry) obj).Value;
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
