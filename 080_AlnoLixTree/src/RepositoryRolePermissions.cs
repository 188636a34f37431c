using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	// --------------------------------------------------
	/// <summary>
	/// Generated Collection class.
	/// </summary>
	[Serializable()]
	public class RepositoryRolePermissions : DataCollectionBase 
	{
		/// <summary>
		/// Constructor for a Collection of RepositoryRolePermission objects.
		/// </summary>
		/// <param name="Parent">A fully qualified Database consistent DW Tree object.</param>
		/// <param name="ReadOnly">Read only access. One of the parameters to apply to collections from which there is need to Update, Insert or Delete a member. If set to ReadOnly, The collection will not update or insert or delete its members. </param>
		protected internal RepositoryRolePermissions(DataObjectBase Parent, bool ReadOnly): base (Parent, ReadOnly)
		{
		}

		// --------------------------------------------------
		/// <summary>
		/// Accesses to the collection's member with the specified id. 
		/// Where the collection's owner does not exists any member with such an id, the indexers exhibit the dependence on the value of the IndexerThrowsException property set on the Tree MemberCollectionCache object. When true, the indexer throws MemberDoesNotExistOrNotAccessibleException. Otherwise it returns Nothing.
		/// </summary>
		public RepositoryRolePermission this[Guid key] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				RepositoryRolePermission temp = m_diction[key] as RepositoryRolePermission;
				if (temp == null && (Root().IndexerThrowsException)) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return temp;
			}
		}

		// --------------------------------------------------
		/// <summary>
		/// Accesses to the collection's member with the specified Index.
		/// </summary>
		public RepositoryRolePermission this[int Index] 
		{
			get 
			{
				// Position counter starts at -1 so that the first member enumerated is index 0.
				int count = -1;
				RepositoryRolePermission obj = null;

				// Without an order list, index follows dictionary enumeration order, which is not
				// guaranteed to be stable; an index past the end falls through and returns null.
				if (m_orderlist == null)
				{
					RepositoryRolePermissionsEnumerator myEnumerator = GetEnumerator();
					while (myEnumerator.MoveNext()) 
					{
						count++;
						obj = myEnumerator.Current;
						if (count == Index)
							return obj;
					}
				}
				else
				{
					// An index past the ordered range first appends every dictionary member not
					// yet listed, in dictionary order, keyed by the next free position. For
					// example, with 3 ordered ids and 5 members, the 2 missing ones become
					// positions 3 and 4.
					if (Index >= m_orderlist.Count)
					{
						// this may happen when the order list does not contain all members
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					// A negative index, or one still past the end after the order list has been
					// extended, returns null rather than throwing.
					if (Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						// Goes through the Guid indexer, so a listed id that is missing from the
						// dictionary throws only when IndexerThrowsException is set.
						return this[key];
					}
				}
				return null;
			}
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the enumerator for this collection that allows For... Each type access.
		/// </summary>
		/// <returns></returns>
		public RepositoryRolePermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new RepositoryRolePermissionsEnumerator( base.GetEnumerator() );
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the trash collection for this collection.
		/// </summary>
		/// <returns></returns>
		public RepositoryRolePermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
            
			// The trash view is read-only and has no parent, so Root and the where clause are
			// copied across explicitly.
			RepositoryRolePermissions retColl = new RepositoryRolePermissions(null, true);
			retColl.m_isTrash = true;
			retColl.Root( Root() );
			retColl.m_WhereClause = m_WhereClause;

			foreach(DictionaryEntry de in m_trashcan)
			{
				RepositoryRolePermission obj = (RepositoryRolePermission)de.Value;
				if (obj != null)
				{
					retColl.m_diction.Add( obj.Identification(), obj );
				}
			}

			// The database is queried only when the cached trashcan yields nothing, so a partly
			// filled cache never pulls in further deleted rows.
			if (retColl.Count == 0) // refresh only if completelly empty
			{
				try
				{
					retColl.Refresh(true);
					foreach(DataObjectBase member in retColl)
					{
						// Reloaded trash members are written back into the owner's trashcan, so
						// later calls are served from the cache.
						m_trashcan[ member.Identification() ] = member;
					}
				}
				catch (Exception e)
				{
					LOG.WriteError(e);
				}
			}

			// An empty trash gives null, not an empty collection.
			if (retColl.Count == 0) return null;
			return retColl;
		}
	
		// --------------------------------------------------
		/// <summary>
		/// Returns the object's type, may be different from the class name
		/// </summary>
		/// <returns>the object's type</returns>
		public override string ObjectType()
		{
			return RepositoryRolePermission.OBJECT_TYPE;
		}

		// --------------------------------------------------
		/// <summary>
		/// Identification column should be overriden by all objects being the memeber of the collection except: 
		/// - lookup objects
		/// - templates
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return RepositoryRolePermission.MEMBER_ID;
		}
		
		// --------------------------------------------------
		/// <summary>
		/// determines whether the member is in SSO security 
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return RepositoryRolePermission.OBJECTGROUP_SSO;
		}

		// --------------------------------------------------
		/// <summary>
		/// determines whether the parent of this collection could be another type than it's parent
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns whether object type is subject of the checkout.
		/// If yes, the collection of such objects can be checked out.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		// --------------------------------------------------
		/// <summary>
		/// Creates the member from the data row.
		/// </summary>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The id column must hold text that parses as a Guid; otherwise the Guid constructor
			// throws and no member is created.
			Guid id = new Guid( dr[IdentificationColumn()].ToString() );

			RepositoryRolePermission obj = Root().Factory.CreateRepositoryRolePermission( id, this, IsReadOnly);
			if (obj != null)
			{
				// A member that is already valid or checked out keeps its in-memory values, so
				// local edits are not overwritten by the row.
				if (!obj.IsValid && !obj.IsCheckedout)
				{
					obj.Refresh(dr);
				}

				// update status from dr
				try 
				{
					AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					obj.InitStatus(status, false);
					obj.PostInitialize();
				}
				catch (Exception) 
				{
				}				
			}

			return obj;
		}

		// --------------------------------------------------
		/// <summary>
		/// Add the megaclass object type member with automatically-generated unique id.
		/// If the collection is read-only, throws CollectionIsReadOnlyException.
		/// </summary>
		/// <returns></returns>
		public RepositoryRolePermission Add()
		{
			return Add( Guid.NewGuid() );
		}
		
		// --------------------------------------------------
		/// <summary>
		/// Add the megaclass object type member with specified unique id.
		/// If the collection is read-only, throws CollectionIsReadOnlyException.
		/// </summary>
		/// <param name="id">Megaclass object type unique id</param>
		/// <returns></returns>
		public RepositoryRolePermission Add(Guid id)
		{
			OnAccess();
			RepositoryRolePermission retObj = null;
			// Read-only collections throw instead of returning null; a null result comes only from
			// the factory.
			if (!IsReadOnly)
			{
				RepositoryRolePermission obj = Root().Factory.CreateRepositoryRolePermission(id, this, IsReadOnly);
				if (obj != null)
				{
					// The status is set to New before the parent role is assigned and before
					// PostInitialize runs.
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The role link is set only when the owner is a RepositoryRole, because this
					// collection allows parents of more than one type.
					if (m_Parent is RepositoryRole)
						obj.RepositoryRole = (RepositoryRole)m_Parent;
					obj.PostInitialize();
					AddMemberToCollection(obj);
					retObj = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}

			return retObj;
		}

		// --------------------------------------------------
		/// <summary>
		/// Collection's 'for ... each' enumerator
		/// </summary>
		public class RepositoryRolePermissionsEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructs the 'for ... each' enumerator
			/// </summary>
			/// <param name="baseEnum">instance of system enumerator</param>
			public RepositoryRolePermissionsEnumerator(IEnumerator baseEnum) 
			{ 
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves the enumerator to next member
			/// </summary>
			/// <returns></returns>
			public bool MoveNext() 
			{ 
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// The RepositoryRolePermission object at the current enumeration location.
			/// </summary>
			public RepositoryRolePermission Current
			{
				get 
				{ 
					object current = baseEnumerator.Current;
					// Members are stored as DictionaryEntry values, so the cast expects the base
					// enumerator to be a dictionary enumerator.
					return (RepositoryRolePermission)((DictionaryEntry)current).Value;
				}
			}

			/// <summary>
			/// Resets the enumerator to its initial position.
			/// </summary>
			public void Reset() 
			{ 
				baseEnumerator.Reset();
			}
		}

	} // RepositoryRolePermissions
	// --------------------------------------------------

	
} // AlnoLix.Tree
