/*
 * Holds the ProjectStringHierarchyMember objects of one parent, keyed by GUID in m_diction, with
 * lookup by id, by position and by name. Lookups go through CheckTimeStamp and OnAccess, and the
 * typed enumerator unwraps the DictionaryEntry items of the base enumerator. CreateMember turns a
 * database row into a member through the root's factory. Add builds a new member in memory,
 * derives its hierarchy and parent keys from this collection's parent, and registers it with
 * AddMemberToCollection. RummageTrashcan returns a separate read-only collection of trashcan
 * entries, taken from m_trashcan or, when that is empty, loaded by a refresh.
 */
using System;
using AlnoLix.ServerAPI.Database;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree
{
	public class ProjectStringHierarchyMembers : DataCollectionBase
	{
		#region Member Constructor Builders
		protected internal ProjectStringHierarchyMembers(DataObjectBase Parent, Boolean ReadOnly)
			: base(Parent, ReadOnly)
		{}
		#endregion
		
		#region Search members

		/// <summary>
		/// A missing key returns null unless the root's IndexerThrowsException is true, in which
		/// case MemberDoesNotExistOrIsNotAccessibleException is thrown.
		/// </summary>
		public ProjectStringHierarchyMember this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object obj = m_diction[key];
				
				if (obj == null && Root().IndexerThrowsException==true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
				
				return (ProjectStringHierarchyMember)obj;
			}
		}
	
		/// <summary>
		/// Without an order list, the members are walked in enumeration order, counting from 0. A
		/// negative or too large Index falls through and returns null.
		/// </summary>
		public ProjectStringHierarchyMember this[int Index]
		{
			get
			{
				int i = -1;
				ProjectStringHierarchyMember obj_;
				ProjectStringHierarchyMembersEnumerator e;

				if (m_orderlist == null)
				{
					e = GetEnumerator();
					while (e.MoveNext())
					{
						i++;
						obj_ = e.Current;
	
						if (i == Index)
						{
							return obj_;
						}
					}
				}
				else
				{
					// With an order list keyed by position, an Index past its end first appends
					// every dictionary member not yet listed at the next free positions. Example:
					// 3 listed, 5 in the dictionary, Index 4 appends two ids at positions 3 and 4,
					// then returns the one at 4.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry objectEntry in m_diction)
						{
							DataObjectBase obj = (DataObjectBase)objectEntry.Value;
							Guid memberId = obj.Identification();
							if (!m_orderlist.ContainsValue(memberId))
							{
								m_orderlist.Add(m_orderlist.Count,obj.Identification());
							}
						}
					}

					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		} 
		#endregion
	
		#region GetEnumerator
		public ProjectStringHierarchyMembersEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			
			return new ProjectStringHierarchyMembersEnumerator(base.GetEnumerator());
		}
		#endregion
		#region Enumerator Class
	
		/// <summary>
		/// Typed wrapper whose Current casts the underlying DictionaryEntry's Value to
		/// ProjectStringHierarchyMember.
		/// </summary>
		public class ProjectStringHierarchyMembersEnumerator
		{
			#region private member variables
			private IEnumerator baseEnumerator;
			#endregion
		
			public ProjectStringHierarchyMembersEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ProjectStringHierarchyMember Current
			{
				get
				{
					DictionaryEntry e = (DictionaryEntry)baseEnumerator.Current;
					return (ProjectStringHierarchyMember)e.Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		
		#region Collection control methods

		/// <summary>
		/// The result is a separate read-only collection flagged as trash, sharing this root and
		/// where clause. It holds null entries only when the trashcan had none.
		/// </summary>
		public ProjectStringHierarchyMembers RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			
			// Create empty Collection
			ProjectStringHierarchyMembers trash = new ProjectStringHierarchyMembers(null,true);
			trash.m_isTrash = true;
			trash.Root(Root());
			trash.m_WhereClause= m_WhereClause;
			
			// first add objects already in the trashcan to the collection
			foreach (object entry in m_trashcan)
			{
				ProjectStringHierarchyMember mtemp = (ProjectStringHierarchyMember)((DictionaryEntry)entry).Value;
				if (!(mtemp == null))
				{
					trash.m_diction.Add(mtemp.Identification(),mtemp);
				}
			}
			// if trashcan is empty, refresh the collection from database
			if (trash.Count == 0)
			{
				try
				{
					trash.Refresh(true);
					
					// add the refreshed objects to the trashcan.
					foreach (DataObjectBase member in trash)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception e)
				{
					LOG.WriteError(e);
				}
			}
			// An empty trash yields null, not an empty collection, so callers must check for null.
			if (trash.Count == 0)
			{
				return null;
			}
			else
			{
				return trash;
			}
		}
		#endregion
		
		#region Names
		public ProjectStringHierarchyMember this[String memberName]
		{
			//자신내에서만 검색
			get
			{
				CheckTimeStamp();
				OnAccess();

				ProjectStringHierarchyMember obj = Name(memberName);

				if (obj == null && Root().IndexerThrowsException==true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				}
				
				return obj;
			}
		}

		public Boolean ContainsName(String name)
		{
			return (!(Name(name) == null));
		}

		/// <summary>
		/// Matches names case-insensitively by comparing upper-cased strings and returns the first
		/// hit in enumeration order. A null name, or no match, returns null; members without a name
		/// are skipped.
		/// </summary>
		private ProjectStringHierarchyMember Name(String membername)
		{
			if (membername == null)
			{
				return null;
			}
			
			ProjectStringHierarchyMember obj = null;

			ProjectStringHierarchyMembersEnumerator e = GetEnumerator();
			while (e.MoveNext())
			{
				obj = e.Current;
				if (!(obj == null) && !(obj.Name == null) && obj.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return obj;
				}
			}
			
			return null;
		}

		#endregion
		#region support routines
		
		public override string ObjectType()
		{
			return "ProjectStringHierarchyMember";
		}

		internal override string IdentificationColumn()
		{
			return "ID";
		}

		internal override bool IsSsoMember()
		{
			return false;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		internal override bool CheckoutEnabled()
		{
			return true;
		}

		internal DataObjectBase Parent
		{
			get	{ return m_Parent; }
		}

		/// <summary>
		/// The ID column must parse as a GUID or the constructor throws. The row is applied only
		/// when the created member is neither valid nor checked out, so an already loaded or
		/// checked-out member keeps its state.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ProjectStringHierarchyMember newmember = Root().Factory.CreateProjectStringHierarchyMember(id,this,IsReadOnly);
			
			if (newmember != null)
			{
				if (!(newmember.IsValid) && !(newmember.IsCheckedout))
				{
					newmember.Refresh(dr);
				}
			}
			
			// Any exception from reading StampStatus, setting the status or PostInitialize is
			// discarded; the member is still returned, possibly without PostInitialize having run.
			try
			{
                var status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				newmember.InitStatus(status);
				
				newmember.PostInitialize();
			}
			catch (Exception)
			{
			}
			return newmember;
		}

		#endregion
		#region Member Control
		
		public ProjectStringHierarchyMember Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException. If the factory returns
		/// null, nothing is added and null is returned.
		/// </summary>
		public ProjectStringHierarchyMember Add(Guid id)
		{
			OnAccess();
			
			ProjectStringHierarchyMember newmember = null;		
			
			if (!IsReadOnly)
			{
				newmember = Root().Factory.CreateProjectStringHierarchyMember(id,this,IsReadOnly);
                if (newmember != null)
				{
					// New Object Must be Created with insert SP until refreshing.
					newmember.InitStatus(EObjectStatus.New, true);

					// Inherits the Parent ID if same typed
					if (newmember.GetType() == m_Parent.GetType())
					{
						newmember.IDProjectStringHierarchy = ((ProjectStringHierarchyMember)m_Parent).IDProjectStringHierarchy;
					}
					else
					{
						newmember.IDProjectStringHierarchy = m_Parent.Identification();
					}
					if (newmember.GetType() == m_Parent.GetType())
					{
						newmember.IDParentStringHierarchyMember= m_Parent.Identification();
					}
										
					// Keys are set before PostInitialize and before the member enters the
					// collection.
					newmember.PostInitialize();

					AddMemberToCollection(newmember);
				}
			}
			else
			{
                throw new CollectionIsReadOnlyException(ObjectType());
			}
			
			return newmember;
		}
		
		#endregion
	}
}
