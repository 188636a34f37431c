/*
 * Keeps SsoCustomGroupManualGroup members keyed by GUID on top of DataCollectionBase, which
 * supplies the m_diction, m_orderlist and m_trashcan stores used here. CreateMember turns data
 * rows into members, and Add creates new members and links them to the collection's parent. The
 * GUID indexer and GetEnumerator run CheckTimeStamp and OnAccess before reading the store.
 * RummageTrashcan builds a separate read-only trash collection, loading from the data source only
 * when the cached trash is empty.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{
	///<summary>A collection of SsoCustomGroupManualGroup objects.</summary>
	/// <seealso cref="AlnoLix.Tree.SsoCustomGroupManualGroup"/>
	public class SsoCustomGroupManualGroups : DataCollectionBase
	{
		/// <summary>constructor</summary>
		protected internal SsoCustomGroupManualGroups(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			
		}
		/// <summary>Index by GUID</summary>
		public SsoCustomGroupManualGroup this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				// A missing key yields null here. Whether the caller gets null or an exception
				// depends on the root's IndexerThrowsException setting.
				object obj = m_diction[key];

				//return null if member doesn't exist in collection
				if(obj == null && Root().IndexerThrowsException) 
				{
					throw(new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key));
				}
				return (SsoCustomGroupManualGroup)obj;
			}
		}


		/// <summary>Index by position</summary>
		public SsoCustomGroupManualGroup this[int Index]
		{
			get
			{
				int i = -1;
				SsoCustomGroupManualGroup current = null;

				// With no order list, position is the zero-based count in enumeration order. An
				// Index past the end, or below zero, never matches and falls through to null.
				if(m_orderlist == null)
				{
					// get collection memebers and iterate if collection can't be indexed directly
					SsoCustomGroupManualGroupsEnumerator enm =  GetEnumerator();
					while(enm.MoveNext())
					{
						i++;
						current = enm.Current;
						if(i == Index)
						{
							return current;
						}
					}
				}
				else
				{
					// The order list can lag behind the dictionary, so unlisted members are
					// appended with the next free position as key. Example: two listed and three
					// stored, Index 2 appends the third member under key 2 and returns it.
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry de in m_diction)
						{
							DataObjectBase member = (DataObjectBase) de.Value;
							Guid id = member.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count,member.Identification());
							}
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						// Going through the GUID indexer reapplies the access checks and the
						// IndexerThrowsException rule.
						return this[key];
					}
				}


				return null;

			}
		}

		/// <summary>
		/// Get an enumerator that can iterate through Collection.
		/// </summary>
		public SsoCustomGroupManualGroupsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoCustomGroupManualGroupsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// 搜索Trashcan中符合此collection的对像群,并返回一个SsoCustomGroupManualGroups collection型别的物件
		/// </summary>
		public SsoCustomGroupManualGroups RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash collection has no parent and is read-only. It takes this collection's root
			// and where clause before Refresh is called on it.
			SsoCustomGroupManualGroups thecollection = new SsoCustomGroupManualGroups(null, true);
			thecollection.m_isTrash = true;
			thecollection.Root(this.Root());
			thecollection.m_WhereClause = this.m_WhereClause;

			foreach(object obj in m_trashcan)
			{
				SsoCustomGroupManualGroup current = (SsoCustomGroupManualGroup)((DictionaryEntry)obj).Value;
				if(current != null)
				{
					thecollection.m_diction.Add(current.Identification(), current);
				}
			}

			// The data source is consulted only when no cached trash exists. Loaded members are
			// written back into m_trashcan under their ids, so a later call takes the cached path.
			// Failures are logged and leave the result empty, which returns null.
			if(thecollection.Count == 0)
			{
				try
				{
					thecollection.Refresh(true);
					foreach(DataObjectBase member in thecollection)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception e)
				{
					LOG.WriteError(e);
				}
			}

			if(thecollection.Count == 0)
				return null;

			return thecollection;
		}


		/// <summary>Get Collection Type</summary>
		public override string ObjectType()
		{
			return "SsoCustomGroupManualGroup";
		}
		/// <summary>
		/// 获取集合物件的标识列名称
		/// 大多数集合对象的标识列都是"ID"，所以就定义为"ID"好了，
		/// 对于特殊的标识列名,你可以在他们的collection中的实行中覆盖它
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
  
		/// <summary>
		/// 比较类型名是否和STS一致
		/// </summary>
		internal override bool IsSsoMember()
		{			
			return true;
		}  
		
		/// <summary>
		/// 表示此集合可以在多个parent下存在，此return 值影响到datacreated的产生
		/// </summary>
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
			get
			{
				return m_Parent;
			}
		}
		/// <summary>Factory for creating new DataMembers from you dr.</summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The identification column text must parse as a GUID, or the Guid constructor throws
			// out of this method.
			Guid id =new Guid(dr[IdentificationColumn()].ToString());
			SsoCustomGroupManualGroup member = this.Root().Factory.CreateSsoCustomGroupManualGroup(id, this,  IsReadOnly);
			if (member != null)
			{
				// Row data is applied only to a member that is neither valid nor checked out, so a
				// checked-out member keeps its own state.
				if(!member.IsValid && !member.IsCheckedout)
				{
					member.Refresh(dr);
				}

				// A missing or non-numeric StampStatus is swallowed, so the member is still
				// returned without status setup or PostInitialize.
				try
				{
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					member.InitStatus(status,false);
					member.PostInitialize();
				}
				catch(Exception)
				{
				}
			}
			return member;
		}

		/// <summary>Add a member to collection.</summary>
		public SsoCustomGroupManualGroup Add()
		{
			return this.Add(Guid.NewGuid());
		}

		/// <summary>Add a member with a specific GUID to collection.</summary>
		public SsoCustomGroupManualGroup Add(Guid id)
		{
			OnAccess();

			//create object
			SsoCustomGroupManualGroup member = null;

			if(!IsReadOnly)
			{
				SsoCustomGroupManualGroup ss = this.Root().Factory.CreateSsoCustomGroupManualGroup(id, this, IsReadOnly);
				if (ss != null)
				{
					// The parent link is set by type test before PostInitialize and before the
					// member enters the collection. A parent of neither type leaves both links
					// unset. A null from the factory makes the method return null.
					ss.InitStatus(EObjectStatus.New,true);
					if(m_Parent is SsoCustomGroup)
						ss.SsoCustomGroup = (SsoCustomGroup)m_Parent;
					if(m_Parent is SsoManualGroup)
						ss.SsoManualGroup = (SsoManualGroup)m_Parent;
					ss.PostInitialize();
					AddMemberToCollection(ss);
					member = ss;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return member;
		}

		/// <summary>the Enumerator of the SsoCustomGroupManualGroups</summary>
		public class SsoCustomGroupManualGroupsEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <summary>constructor</summary>
			public SsoCustomGroupManualGroupsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>Gets element at current position.</summary>
			public SsoCustomGroupManualGroup Current
			{
				get
				{
					
					object obj = baseEnumerator.Current;

					// The base enumerator yields DictionaryEntry items, so the member is the
					// entry's Value.
					return (SsoCustomGroupManualGroup)(((System.Collections.DictionaryEntry)obj).Value);						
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
