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
	/// This is the typed collection of ApplicationPlanningRoleAuthorizationObject objects, keyed by
	/// GUID in m_diction.
	/// </summary>
	public class ApplicationPlanningRoleAuthorizationObjects : DataCollectionBase
	{
		#region Methods

		#region Internals

		/// <summary>
		/// Constructor of class ApplicationPlanningRoleAuthorizationObjects.
		/// </summary>
		/// <param name="Parent">Link to parent object in tree hierarchy.</param>
		/// <param name="ReadOnly">Defines whether the object is to be read-only or not.</param>
		protected internal ApplicationPlanningRoleAuthorizationObjects (DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{
		}

		#endregion //Internals
		
		#region Access Collections by index

		/// <summary>Collections can be indexed with a Guid value.</summary>
		public ApplicationPlanningRoleAuthorizationObject this[System.Guid key] 
		{ 
			get 
			{
				CheckTimeStamp(); OnAccess();
				// A missing key yields null unless Root().IndexerThrowsException is set.
				Object obj = m_diction[key]; 
				if (obj == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key); 
				return (ApplicationPlanningRoleAuthorizationObject) obj;
			} 
		}
		
		/// <summary>Collections can be indexed with a zero-based int value.</summary>
		public ApplicationPlanningRoleAuthorizationObject this[int Index] 
		{ 
			get 
			{ 
				int i = -1;
				ApplicationPlanningRoleAuthorizationObject curObj = null;
				// Without an order list this is a linear walk in dictionary order, and an index
				// out of range returns null.
				if (m_orderlist == null)
				{
					//The ordered list has not been initialized yet
					//No sort order whatever!!!
					ApplicationPlanningRoleAuthorizationObjectsEnumerator iter = GetEnumerator();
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
					// For an index past the known order, the unlisted entries are appended in
					// dictionary order. Example: with a Count of 1 and 4 entries, the other three
					// are given indexes 1 to 3.
					if(Index >= m_orderlist.Count)
					{
						foreach ( System.Collections.DictionaryEntry entry in m_diction)
						{
							curObj = (ApplicationPlanningRoleAuthorizationObject) entry.Value;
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
						return this[id];
					}
				}
				return null; 
			} 
		}
		
		#endregion //Access Collections by index

		/// <summary>
		/// Current unwraps the DictionaryEntry value from the base enumerator.
		/// </summary>
		public class ApplicationPlanningRoleAuthorizationObjectsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			public ApplicationPlanningRoleAuthorizationObjectsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ApplicationPlanningRoleAuthorizationObject Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ApplicationPlanningRoleAuthorizationObject) ((System.Collections.DictionaryEntry) current).Value; 
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Returns an enumerator over all ApplicationPlanningRoleAuthorizationObjects in this collection.
		/// </summary>
		public ApplicationPlanningRoleAuthorizationObjectsEnumerator GetEnumerator()
		{
			CheckTimeStamp(); OnAccess();
			return new ApplicationPlanningRoleAuthorizationObjectsEnumerator(base.GetEnumerator());
		}
		
		public ApplicationPlanningRoleAuthorizationObjects RummageTrashcan()
		{
			CheckTimeStamp(); OnAccess();
			// The trash view is read-only and has no parent, and it shares the root and the where
			// clause.
			ApplicationPlanningRoleAuthorizationObjects collEntities = new ApplicationPlanningRoleAuthorizationObjects(null, true);
			collEntities.m_isTrash = true;		
			collEntities.Root(this.Root());
			collEntities.m_WhereClause = m_WhereClause;
		
			foreach(Object obj in this.m_trashcan)
			{	
				ApplicationPlanningRoleAuthorizationObject curObj = (ApplicationPlanningRoleAuthorizationObject) ((System.Collections.DictionaryEntry) obj).Value;
				if(curObj != null)
				{
					collEntities.m_diction.Add( curObj.Identification() , curObj);
				}
			}
			// The server is only queried when the in-memory trashcan is empty. Errors are logged,
			// and an empty result gives null.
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
			if(collEntities.Count == 0)
			{
				return null;
			}
			return collEntities;
		}

		public override String ObjectType ()
		{
			return "ModelRoleAuthorizationObject";
		}
		internal override String IdentificationColumn()
		{
			return ApplicationPlanningRoleAuthorizationObject.MEMBER_ID;
		}
		internal override Boolean IsSsoMember ()
		{
			return ApplicationPlanningRoleAuthorizationObject.OBJECTGROUP_SSO;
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
			// The ID column must hold a GUID string, or this line throws.
			id = new System.Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanningRoleAuthorizationObject newObj = Root().Factory.CreateApplicationPlanningRoleAuthorizationObject(id, this, IsReadOnly);
			// A valid or checked-out object keeps its current state and is not refilled from the
			// row.
			if(newObj != null && !newObj.IsValid && !newObj.IsCheckedout)
			{		
				newObj.Refresh(dr);
			}
			try
			{
				// If StampStatus fails to convert, the empty catch swallows the error, and both
				// InitStatus and PostInitialize are skipped.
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
		/// Add a new ApplicationPlanningRoleAuthorizationObject to the collection ApplicationPlanningRoleAuthorizationObjects with a random new Guid as identification.
		/// </summary>
		public ApplicationPlanningRoleAuthorizationObject Add()
		{
			System.Guid id = System.Guid.NewGuid();
			return Add(id);
		}
		/// <summary>
		/// Add a new ApplicationPlanningRoleAuthorizationObject to the collection ApplicationPlanningRoleAuthorizationObjects with an identification guid.
		/// </summary>
		/// <param name="id">The Guid value for the identification (primary key field) of the new object. </param>
		public ApplicationPlanningRoleAuthorizationObject Add(System.Guid id)
		{
			OnAccess();
			ApplicationPlanningRoleAuthorizationObject item = null;
			if (!IsReadOnly)
			{
				ApplicationPlanningRoleAuthorizationObject newObj = Root().Factory.CreateApplicationPlanningRoleAuthorizationObject(id, this, IsReadOnly);
				if(newObj != null)
				{
					// The status is set to New before the role link is assigned, so the setter
					// accepts the change.
					newObj.InitStatus(EObjectStatus.New,true);
					// The role is linked only when the parent is an ApplicationPlanningRole, so a
					// collection under any other parent leaves the link unset.
					if(m_Parent is ApplicationPlanningRole)
					{
						newObj.ApplicationPlanningRole = (ApplicationPlanningRole)m_Parent;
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
