using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Security;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;
using AlnoLix.SSOAuthentication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is the typed collection of ApplicationPlanningRole objects, keyed by GUID in m_diction.
	/// </summary>
	public class ApplicationPlanningRoles : DataCollectionBase
	{
		#region Methods

		#region Internals

		/// <summary>
		/// Constructor of class ApplicationPlanningRoles.
		/// </summary>
		/// <param name="Parent">Link to parent object in tree hierarchy.</param>
		/// <param name="ReadOnly">Defines whether the object is to be read-only or not.</param>
		protected internal ApplicationPlanningRoles (DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{
		}

		#endregion //Internals
		
		#region Access Collections by index

		/// <summary>Collections can be indexed with a Guid value.</summary>
		public ApplicationPlanningRole this[System.Guid key] 
		{ 
			get 
			{
				CheckTimeStamp(); OnAccess();
				// A missing key yields null unless Root().IndexerThrowsException is set, in which
				// case it throws.
				Object obj = m_diction[key]; 
				if (obj == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key); 
				return (ApplicationPlanningRole) obj;
			} 
		}
		
		/// <summary>Collections can be indexed with a zero-based int value.</summary>
		public ApplicationPlanningRole this[int Index] 
		{ 
			get 
			{ 
				int i = -1;
				ApplicationPlanningRole curObj = null;
				// Without an order list this is a linear walk in dictionary order. An out-of-range
				// or negative index returns null.
				if (m_orderlist == null)
				{
					//The ordered list has not been initialized yet
					//No sort order whatever!!!
					ApplicationPlanningRolesEnumerator iter = GetEnumerator();
					while (iter.MoveNext())
					{
						i++;
						curObj = iter.Current;
						if(i == Index)
						{
							return curObj;
						}
					}
				}
				else
				{
					// For an index past the known order, every dictionary entry not yet in the
					// list is appended. Example: with a Count of 2 and 3 entries, the third entry
					// is given index 2.
					if(Index >= m_orderlist.Count)
					{
						foreach ( System.Collections.DictionaryEntry entry in m_diction)
						{
							curObj = (ApplicationPlanningRole) entry.Value;
							System.Guid id = curObj.Identification();
							//Build items now into the m_orderlist for this index to be working
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count,curObj.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						// The lookup goes through the GUID indexer, so a stale ID may return null
						// or throw.
						return this[id];
					}
				}
				return null; 
			} 
		}
		
		#endregion //Access Collections by index

		/// <summary>
		/// This enumerator unwraps DictionaryEntry values from the base enumerator, so Current is
		/// the role and not the key/value pair.
		/// </summary>
		public class ApplicationPlanningRolesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			public ApplicationPlanningRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ApplicationPlanningRole Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ApplicationPlanningRole) ((System.Collections.DictionaryEntry) current).Value; 
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Returns an enumerator over all ApplicationPlanningRoles in this collection.
		/// </summary>
		public ApplicationPlanningRolesEnumerator GetEnumerator()
		{
			CheckTimeStamp(); OnAccess();
			return new ApplicationPlanningRolesEnumerator(base.GetEnumerator());
		}
		
		public ApplicationPlanningRoles RummageTrashcan()
		{
			CheckTimeStamp(); OnAccess();
			// The trash view is read-only and has no parent. It shares the root and the where
			// clause so that a refresh queries the same scope.
			ApplicationPlanningRoles collEntities = new ApplicationPlanningRoles(null, true);
			collEntities.m_isTrash = true;		
			collEntities.Root(this.Root());
			collEntities.m_WhereClause = m_WhereClause;
		
			foreach(Object obj in this.m_trashcan)
			{	
				ApplicationPlanningRole curObj = (ApplicationPlanningRole) ((System.Collections.DictionaryEntry) obj).Value;
				if(curObj != null)
				{
					collEntities.m_diction.Add( curObj.Identification() , curObj);
				}
			}
			// The server is only queried when the in-memory trashcan is empty. The loaded items
			// are then cached back into m_trashcan.
			if (collEntities.Count == 0) 
			{
				try
				{
					collEntities.Refresh(true);
					foreach (DataObjectBase member in collEntities)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			// An empty trash gives null, not an empty collection.
			if(collEntities.Count == 0)
			{
				return null;
			}
			return collEntities;
		}

		/// <summary>
		/// Collections can be indexed with a string-value.
		/// </summary>
		public ApplicationPlanningRole this[String memberName] 
		{ 
			get 
			{
				CheckTimeStamp(); OnAccess();
				ApplicationPlanningRole obj = Name(memberName); 
				if ( obj == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName); 
				return obj; 
			} 
		}
		/// <summary>
		/// Checks whether there is an object with the specified Name.
		/// </summary>
		/// <returns>Whether there is an object with the specified Name.</returns>
		public bool ContainsName(string name)
		{
		  return !(Name(name) == null);
		}
		private ApplicationPlanningRole Name(string membername)
		{
			// A null name matches nothing. Names are compared without regard to case, using
			// ToUpper in the current culture, and the first match wins.
			if(membername == null)
			{
				return null;
			}
			ApplicationPlanningRole obj = null; 
			ApplicationPlanningRolesEnumerator iter = GetEnumerator();

			while(iter.MoveNext())
			{
				obj = iter.Current;
				if(obj != null && obj.Name != null &&
					obj.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return obj;
					}
			}

			return null;
		}


		public override String ObjectType ()
		{
			return "ProjectOrModelRole";
		}
		internal override String IdentificationColumn()
		{
			return ApplicationPlanningRole.MEMBER_ID;
		}
		internal override Boolean IsSsoMember ()
		{
			return ApplicationPlanningRole.OBJECTGROUP_SSO;
		}
		internal override Boolean MultipleParentType()
		{
			return true;
		}
		///<summary> This is required for security "overrides"</summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid id;
			// The ID column must hold a GUID string. A DBNull or malformed value throws here
			// before any object is created.
			id = new System.Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanningRole newObj = Root().Factory.CreateApplicationPlanningRole(id, this, IsReadOnly);
			// A valid or checked-out object is not refilled from the row, so local edits in a
			// checked-out object are kept.
			if(newObj != null && !newObj.IsValid && !newObj.IsCheckedout)
			{		
				newObj.Refresh(dr);
			}
			try
			{
				// A missing or NULL StampStatus column is swallowed by the empty catch, and in
				// that case PostInitialize is also skipped.
				AlnoLix.ServerAPI.Database.EObjectStatus stampStatus = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				//ATTENTION: We don't need another refresh -> the PostStatus is already included in the refresh
				newObj.InitStatus(stampStatus, false);
				newObj.PostInitialize();
			}
			catch (Exception )
			{	//StatusTag should never be NULL: DBUtil or DBRead must be fault
			}
			return newObj;
		}
		/// <summary>
		/// Add a new ApplicationPlanningRole to the collection ApplicationPlanningRoles with a random new Guid as identification.
		/// </summary>
		public ApplicationPlanningRole Add()
		{
			System.Guid id = System.Guid.NewGuid();
			return Add(id);
		}
		/// <summary>
		/// Add a new ApplicationPlanningRole to the collection ApplicationPlanningRoles with an identification guid.
		/// </summary>
		/// <param name="id">The Guid value for the identification (primary key field) of the new object. </param>
		public ApplicationPlanningRole Add(System.Guid id)
		{
			// Add throws on a read-only collection. It returns null only if the factory returns
			// null.
			OnAccess();
			ApplicationPlanningRole item = null;
			if (!IsReadOnly)
			{
				ApplicationPlanningRole newObj = Root().Factory.CreateApplicationPlanningRole(id, this, IsReadOnly);
				if(newObj != null)
				{
					// The status is set to New before the parent link is assigned, so the setter
					// sees a new object when it calls CanChange.
					newObj.InitStatus(EObjectStatus.New,true);
					// The role is linked only when this collection hangs under an
					// ApplicationPlanning, so a collection with no parent leaves the link unset.
					if(m_Parent is ApplicationPlanning)
					{
						newObj.ApplicationPlanning = (ApplicationPlanning)m_Parent;
					}
					
					newObj.PostInitialize();
					AddMemberToCollection(newObj);
					item = newObj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return item;
		}
		#endregion //Methods

	}
}
