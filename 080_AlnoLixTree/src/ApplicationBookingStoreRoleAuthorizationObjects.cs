using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tree
{
	#region ApplicationBookingStoreRoleAuthorizationObjects

	/// <summary>
	/// contains the generic collection of children of type ApplicationBookingStoreRoleAuthorizationObject
	/// </summary>
	public class ApplicationBookingStoreRoleAuthorizationObjects : DataCollectionBase
	{
		/// <summary>
		/// constructor
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal ApplicationBookingStoreRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent,ReadOnly)
		{
		}

		#region Indexer

		/// <summary>
		/// Indexer by id: collection[key]
		/// </summary>
		public new ApplicationBookingStoreRoleAuthorizationObject this[System.Guid key]
		{
			get
			{
				// Refreshes and checks access before the lookup.
				CheckTimeStamp();
				OnAccess();
				object o = m_diction[key];
				// A missing id returns null unless the root throws.
				if(o == null && Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ApplicationBookingStoreRoleAuthorizationObject)o;
			}
		}

		/// <summary>
		/// indexer by int: collection[int] - if sorted: returns Item with order = Index
		/// </summary>
		public new ApplicationBookingStoreRoleAuthorizationObject this[int Index]
		{
			get
			{
				// Positions start at 0.
				int i = -1;
				ApplicationBookingStoreRoleAuthorizationObject obj = null;
				// Without an order list, position follows dictionary enumeration order.
				if (m_orderlist == null)
				{
					ApplicationBookingStoreRoleAuthorizationObjectsEnumerator enumerator = GetEnumerator();
					while (enumerator.MoveNext())
					{
						i++;
						obj = enumerator.Current;
						if (i == Index)
						{
						  return obj;
						}
					}
				}
				else
				{
					//es wurde im NormalFall noch nicht iteriert, da weniger Elemente in m_orderlist vorhanden als in m_diction
					if(Index >= m_orderlist.Count)
					{
						// Members not in the order list are appended under keys equal to the
						// running count. For example, 4 ordered and 6 members give keys 4 and 5.
						foreach(DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = ((DataObjectBase)de.Value);
							Guid gid = dob.Identification();
							if(!m_orderlist.ContainsValue(gid))
							{
								m_orderlist.Add(m_orderlist.Count,dob.Identification());
							}
						}
					}
					 
					if(Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Goes through the id indexer, so checks and the throw setting apply.
						return this[id];
					}
				}
				// Negative or out-of-range indexes return null.
				return null;	
			}
		}
		#endregion

		/// <summary>
		/// returns the enumerator for the collection
		/// </summary>
		/// <returns></returns>
		public ApplicationBookingStoreRoleAuthorizationObjectsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ApplicationBookingStoreRoleAuthorizationObjectsEnumerator( base.GetEnumerator());
		}

		/// <summary>
		/// looks into the reservoir for deleted but restorable ApplicationBookingStoreRoleAuthorizationObject objects and returns them in a new collection
		/// </summary>
		/// <returns>new collection of ApplicationBookingStoreRoleAuthorizationObject objects</returns>
		public ApplicationBookingStoreRoleAuthorizationObjects RummageTrashcan() 
		{
			CheckTimeStamp();
			OnAccess();
			// Detached read-only result that uses this collection's root and where clause so the
			// refresh hits the same scope.
			ApplicationBookingStoreRoleAuthorizationObjects coll = new ApplicationBookingStoreRoleAuthorizationObjects(null,true);
			// Must precede the refresh so deleted rows are fetched.
			coll.m_isTrash = true;
			coll.Root(Root());
			coll.m_WhereClause = m_WhereClause;
			ApplicationBookingStoreRoleAuthorizationObject obj;
			// The cached trashcan is used first, and the server is queried only when the cache is
			// empty.
			foreach(DictionaryEntry de in m_trashcan)
			{
				obj = (ApplicationBookingStoreRoleAuthorizationObject)(de.Value);
				if(obj != null) 
				{
					coll.m_diction.Add(obj.Identification(), obj);
				}
			}
			if(coll.Count == 0) 
			{
				try 
				{
					coll.Refresh(true);
					foreach(DataObjectBase dob in coll) 
					{
						// Caches the fetched objects for the next call.
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch(Exception ex) 
				{
					// Server failures are logged and lead to a null return.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			if(coll.Count == 0) 
			{
				// Nothing restorable is reported as null.
				return null;
			}
			return coll;
		}

		#region Object's functions

		public override string ObjectType()
		{
			// The server-side type name, which differs from the class name and is used in
			// exceptions.
			return "ModelRoleAuthorizationObject";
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

		#endregion Object's functions


		/// <summary>
		/// creates the right member for this collection
		/// </summary>
		/// <param name="dr">datarow</param>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) 
		{
			// The id column is parsed as Guid text and throws if malformed.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationBookingStoreRoleAuthorizationObject member = Root().Factory.CreateApplicationBookingStoreRoleAuthorizationObject( id, this, m_isReadOnly);
			if (member != null)
			{
				// Rows do not overwrite members that are valid or checked out.
				if(member.IsValid == false && member.IsCheckedout == false) 
				{
					member.Refresh(dr);
				}
			}
			try
			{
				// Status comes from StampStatus. Any failure is swallowed, leaving the member
				// without status initialization.
				ServerAPI.Database.EObjectStatus stampStatus = (ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(stampStatus,false);
				member.PostInitialize();
			}
			catch(Exception)
			{
				//Don't call Log or Warn here !!!!! (-> infinite loop)
			}
			return member;
		}

		#region Create

		/// <summary>
		/// adds an entry to the collection with a newly generated id
		/// </summary>
		/// <returns></returns>
		public ApplicationBookingStoreRoleAuthorizationObject Add() 
		{
			return Add(System.Guid.NewGuid());
		}


		/// <summary>
		/// adds an entry to the collection with the given id
		/// </summary>
		/// <returns></returns>
		public ApplicationBookingStoreRoleAuthorizationObject Add(System.Guid id) 
		{
            OnAccess();
			ApplicationBookingStoreRoleAuthorizationObject member = null;
			// Adding to a read-only collection throws.
			if(m_isReadOnly == false) 
			{
				member = Root().Factory.CreateApplicationBookingStoreRoleAuthorizationObject( id, this, m_isReadOnly);
				if(member != null)
				{
					// New status is set before the role link and PostInitialize.
					member.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					// Links to the role object only when the parent is a role. Under any other
					// parent the member is added without that link.
					if(m_Parent is ApplicationBookingStoreRole) 
					{
						member.ApplicationBookingStoreRole = (ApplicationBookingStoreRole)m_Parent;
					}
					member.PostInitialize();
					// A null factory result is not added, and null is returned.
					AddMemberToCollection(member);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return member;
		}

		#endregion Create

		#region Enumerator

		/// <summary>
		/// an ApplicationBookingStoreRoleAuthorizationObject enumerator
		/// </summary>
		public class ApplicationBookingStoreRoleAuthorizationObjectsEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// constructor
			/// </summary>
			/// <param name="baseEnum">the base enumerator of the dictionary used by this collection</param>
			public ApplicationBookingStoreRoleAuthorizationObjectsEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}
	
			/// <summary>
			/// determines if there is a next entry in the collection
			/// </summary>
			/// <returns>true if there is another entry, false otherwise</returns>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
	
			/// <summary>
			/// a property that allows to return the current ApplicationBookingStoreRoleAuthorizationObject
			/// </summary>
			public ApplicationBookingStoreRoleAuthorizationObject Current 
			{
				get
				{
					object current = baseEnumerator.Current;
					// Returns the value part of each dictionary entry.
					return (ApplicationBookingStoreRoleAuthorizationObject)(((DictionaryEntry) current).Value);
				}
			}
			
			/// <summary>
			/// resets the enumerator to the beginning of the collection
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		#endregion Enumerator
	}
	#endregion ApplicationBookingStoreRoleAuthorizationObjects
}
