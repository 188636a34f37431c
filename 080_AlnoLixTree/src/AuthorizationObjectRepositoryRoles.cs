using System; 
using System.Data;
using System.Collections; 
using System.ComponentModel; 
using AlnoLix.Tools; 
using AlnoLix.Resource; 
using EmptyArgumentException = AlnoLix.Tools.DWCoreEmptyArgumentException; 	

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object represents a collection of selected AuthorizationObjectRepositoryRole objects.
	/// </summary>
	public class AuthorizationObjectRepositoryRoles : DataCollectionBase
	{
		#region Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		protected internal AuthorizationObjectRepositoryRoles(DataObjectBase Parent, System.Boolean ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion 
		#region Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This property returns the AuthorizationObjectRepositoryRole object with the specified GUID.
		/// </summary>
		/// <param name="key">A Guid object representing the primary key 
		/// in the object source</param>
		public AuthorizationObjectRepositoryRole this [System.Guid key] 
		{
			get 
			{
				// The timestamp is checked and access is handled before the dictionary is read, so
				// the lookup sees current members.
				CheckTimeStamp();
				OnAccess();
				object result = m_diction[key];
				// A missing key either throws or returns null, depending on
				// Root().IndexerThrowsException.
				if(result == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				else
				{
					return (AuthorizationObjectRepositoryRole)result;
				}
			}
		}
		/// <summary>
		/// This property the AuthorizationObjectRepositoryRole object on the specified index value.
		/// </summary>
		/// <remarks>This property is slower than the indexing by Guid.</remarks>
		/// <param name="Index">A zero based index value.</param>
		public AuthorizationObjectRepositoryRole this[int Index]
		{
			get
			{
				// pos starts at -1 so that the first MoveNext makes it 0. Index 2 therefore
				// returns the third item that is enumerated.
				int pos                 = -1;
				AuthorizationObjectRepositoryRole returnObject = null;
				if (m_orderlist == null)
				{
					AuthorizationObjectRepositoryRoles.AuthorizationObjectRepositoryRolesEnumerator enumerator = GetEnumerator();
					while (enumerator.MoveNext())
					{
						pos++;
						returnObject = enumerator.Current;
						if (pos == Index)
						{
							return returnObject;
						}
					}
				}
				else
				{
					// When the index is past the known order, members in the dictionary but not
					// yet in m_orderlist are appended with keys Count, Count+1 and so on. This
					// keeps the positions dense from 0.
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid memberId = member.Identification();
							if(!m_orderlist.ContainsValue(memberId))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());	
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				// Null is returned for an index that is out of range or negative. No exception is
				// thrown.
				return null;
			}
		}
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// End Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#endregion
		#region Public Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#region GetEnumerator
		/// <summary>
		/// This method returns an enumerator that can iterate through
		/// the inner list.
		/// </summary>
		public AuthorizationObjectRepositoryRoles.AuthorizationObjectRepositoryRolesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new AuthorizationObjectRepositoryRoles.AuthorizationObjectRepositoryRolesEnumerator(base.GetEnumerator());
		}
		#endregion
		#region RemoveFromTrashcan
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Methods returning another collection of new objects based on
		// Trashcan method.
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This method returns new collection from deleted objects
		/// that are still in memory.
		/// </summary>
		public AuthorizationObjectRepositoryRoles RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is a read-only collection with no parent. It shares the root and the
			// where clause so that its Refresh queries the same set.
			AuthorizationObjectRepositoryRoles returnList = new AuthorizationObjectRepositoryRoles(null, true);
			returnList.m_isTrash = true;
			returnList.Root(this.Root());
			returnList.m_WhereClause = this.m_WhereClause;
			foreach(DictionaryEntry entry  in this.m_trashcan)
			{
				AuthorizationObjectRepositoryRole authorizationObjectRepositoryRole = (AuthorizationObjectRepositoryRole)entry.Value;
				if(authorizationObjectRepositoryRole != null)
				{
					returnList.m_diction.Add(authorizationObjectRepositoryRole.Identification(), authorizationObjectRepositoryRole);
				}
			}
			// If nothing deleted is held in memory, the collection is refreshed as trash from the
			// store, and each member found is cached back into this trashcan.
			if(returnList.Count == 0)
			{
				try
				{
					returnList.Refresh(true);
					foreach (AuthorizationObjectRepositoryRole authorizationObjectRepositoryRole in returnList)
					{
						this.m_trashcan[authorizationObjectRepositoryRole.Identification()] = authorizationObjectRepositoryRole;
					}
				}
				catch(Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			// An empty trash gives null, not an empty collection, so callers must check for null.
			if(returnList.Count == 0)
			{
				return null;
			}
			else
			{
				return returnList;
			}
		}
		#endregion

		#endregion
		#region Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#region Class Name
		/// <summary>
		/// This method returns AuthorizationObjectRepositoryRole, name of the contained object
		/// </summary>
		public override string ObjectType()
		{
			return "AuthorizationObjectRepositoryRole";
		}
		#endregion
		#region IdentificationColumn
		/// <summary>
		/// This method returns "ID", name of the primary key member
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		#endregion
		#region IsSsoMember
		/// <summary>
		/// Returns false. The AuthorizationObjectRepositoryRoles collection is stored locally.
		/// </summary>
		internal override System.Boolean IsSsoMember()
		{
			return false;
		}
		#endregion
		#region MultiParentType
		/// <summary>
		/// Returns true. The AuthorizationObjectRepositoryRoles collection can have multiple parents.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}
		#endregion
		#region CheckoutEnable
		/// <summary>
		/// Returns true. The AuthorizationObjectRepositoryRoles collection support checkout.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		#endregion
		#region CreateMember
		/// <summary>
		/// This method returns a new member created from the specified DataRow.
		/// </summary>
		/// <param name="dr">A valid DataRow containing all data 
		/// member values.</param>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// Create empty object
			System.Guid id =  new Guid(dr[this.IdentificationColumn()].ToString());
			AuthorizationObjectRepositoryRole obj = Root().Factory.CreateAuthorizationObjectRepositoryRole(id, this, this.IsReadOnly);
			// The factory may hand back an existing instance. Only objects that are not yet valid
			// and not checked out are overwritten from the row, so local edits survive.
			if(obj!=null && !obj.IsValid && !obj.IsCheckedout)
			{
				// Update object
				obj.Refresh(dr);
			}
			// StampStatus is optional. A missing column or a bad value skips status setup and
			// PostInitialize without any error.
			try
			{
                AlnoLix.ServerAPI.Database.EObjectStatus stampStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(stampStatus, false);
				obj.PostInitialize();
			}
			catch(Exception){}
			
			return obj;
		}
		#endregion
		#endregion
		#region Add
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Add methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This method adds a new AuthorizationObjectRepositoryRole member to the collection.
		/// The new member is inited with a new GUID.
		/// </summary>
		public AuthorizationObjectRepositoryRole Add()
		{
			// Each call creates a fresh random ID, so two calls never collide on the key.
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// This method adds a new AuthorizationObjectRepositoryRole member to the collection 
		/// and initializes it with the specified GUID object.
		/// </summary>
		/// <param name="id">A valid GUID. A valid GUID not already in the database. Must
		/// not be an empty GUID..</param>
		public AuthorizationObjectRepositoryRole Add(System.Guid id)
		{
			OnAccess();
			AuthorizationObjectRepositoryRole returnObject = null;
			// A read-only collection throws here. A null from the factory instead makes the method
			// return null.
			if (! this.IsReadOnly)
			{
				AuthorizationObjectRepositoryRole obj = Root().Factory.CreateAuthorizationObjectRepositoryRole(id, this, this.IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The new member is linked to the parent role only when this collection
					// belongs to a RepositoryRole.
					if(this.m_Parent is RepositoryRole)
					{
						obj.RepositoryRole = (RepositoryRole)this.m_Parent;
					}
					obj.PostInitialize();
					this.AddMemberToCollection(obj);
					returnObject = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return returnObject;
		}
		#endregion

		#region Public Class AuthorizationObjectRepositoryRolesEnumerator
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Custom Enumerator
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
        /// <summary>
		/// When called by the GetEnumerator method in the AuthorizationObjectRepositoryRoles class, this class
		/// provide an enumerator capable of iterating through a collection of AuthorizationObjectRepositoryRole objects.
		/// </summary>
		public class AuthorizationObjectRepositoryRolesEnumerator 
		{
			private System.Collections.IEnumerator baseEnumerator;
			
			/// <summary>
			/// Constructor of an enumerator object.
			/// </summary>
			/// <param name="baseEnum">A valid inner GetEnumerator.</param>
			public AuthorizationObjectRepositoryRolesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Tries to positions the enumerator to the next member in the collection.
			/// Returns false if at end of collection.
			/// </summary>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

				/// <summary>
				/// Returns the current AuthorizationObjectRepositoryRole in the collection.
				/// </summary>
				public AuthorizationObjectRepositoryRole Current 
				{
					get 
					{
						object current = baseEnumerator.Current;
						// The base enumerator yields DictionaryEntry items, and the stored value
						// is unwrapped here.
						return (AuthorizationObjectRepositoryRole)((DictionaryEntry)current).Value;
					}
				}

			/// <summary>
			/// Reset position in collection to before the first member.
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		
		}
		#endregion			
	}
}
