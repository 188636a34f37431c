using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Query;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection of ApplicationBookingStoreRolePermission objects
    /// </summary>
    public class ApplicationBookingStoreRolePermissions : DataCollectionBase
    {
        #region Overriden methods

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="Parent">The parent object of this collection.</param>
        /// <param name="ReadOnly">Specifies if the memebers of this collection must be readonly</param>
        protected internal ApplicationBookingStoreRolePermissions(DataObjectBase Parent,bool ReadOnly):
              base(Parent,ReadOnly)
        {
        }

        /// <summary>
        /// Gets a member of this collection. This member is identified by primary key.
        /// </summary>
        public ApplicationBookingStoreRolePermission this[ System.Guid key ] 
		{
            get 
            {  
                // The timestamp check and access hook run before the lookup so that the dictionary
                // reflects the current state when it is read.
                CheckTimeStamp();
                OnAccess();
                object member = m_diction[key];
                // A missing key yields null unless the root is set to throw, so callers must
                // handle both outcomes depending on that setting.
                if (member == null && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ApplicationBookingStoreRolePermission)member; 
            }
        }

        /// <summary>
        /// Gets a member of this collection. This member is identified by its order in
        /// the collection.
        /// </summary>
        public ApplicationBookingStoreRolePermission this[ int Index ]  
		{
			get 
            {  
                // Starts at -1 so the first enumerated member gets position 0.
                int i=-1;
                ApplicationBookingStoreRolePermission member=null; 
                // Without an order list the position is found by walking the enumerator, so lookup
                // cost grows with the index.
                if (m_orderlist==null)
                {
                    ApplicationBookingStoreRolePermissionsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    { 
                        i++; 
                        member=enumerator.Current; 
                        if (i == Index)
                        {
                            return member;
                        } 
                    } 
                }
                else
                {
                    // An index past the known order means members were added to the dictionary
                    // since the order list was built; they are appended at the end in dictionary
                    // order.
                    if (Index>=m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
							DataObjectBase dataObject=(DataObjectBase)entry.Value;
                            Guid key=dataObject.Identification();
							// Keys already in the order list are skipped so each member keeps its
							// first position and is never listed twice.
							if (!m_orderlist.ContainsValue(key))
							{
                                // Using the current count as the key keeps positions contiguous,
                                // for example 0, 1, 2 then 3 for the next new member.
                                m_orderlist.Add(m_orderlist.Count, dataObject.Identification());
                            }     
                        }
                    }
                    // An index still at or beyond the count after the catch-up, or a negative
                    // index, returns null instead of throwing.
                    if (Index<m_orderlist.Count)
                    {
                        Guid key=m_orderlist[Index];
                        // Goes through the key indexer, so a key whose member is gone may throw
                        // depending on the root setting.
                        return this[key];
                    }
                    else
                    {
                        return null;
                    }
                }
                // Reached only when the enumeration ends before the requested position.
                return null;
            }
        }


        /// <summary>
        /// Gets an enumerator to enumerate the member of this collection
        /// </summary>
		/// <returns>An instance of ApplicationBookingStoreRolePermissionsEnumerator</returns>
        public new ApplicationBookingStoreRolePermissionsEnumerator GetEnumerator()
		{ 
			CheckTimeStamp();
			OnAccess();
			return new ApplicationBookingStoreRolePermissionsEnumerator(base.GetEnumerator());
		}

        /// <summary>
        /// Refresh the trashcan and add the members retrieved from the trashcan to this collection.
        /// </summary>
		/// <returns>A collection of ApplicationBookingStoreRolePermission objects</returns>
        public ApplicationBookingStoreRolePermissions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // Create the result Collection
            ApplicationBookingStoreRolePermissions resultCollection = new ApplicationBookingStoreRolePermissions(null, true);
            // The result is flagged as trash and shares this root and filter so that a refresh on
            // it loads deleted members for the same selection.
            resultCollection.m_isTrash = true;
            resultCollection.Root(this.Root());
            resultCollection.m_WhereClause = this.m_WhereClause;
            // Add Trashcan members to collection
            foreach (DictionaryEntry item in m_trashcan)
            {
                ApplicationBookingStoreRolePermission member = (ApplicationBookingStoreRolePermission)item.Value;
                if (member != null)
                {
                    // Only non-null trashcan entries are copied; Add throws if two entries share
                    // an identification.
                    resultCollection.m_diction.Add(member.Identification(), member);
                }
            }
            // Apply a Refresh on the trashcan if the collection is empty
            if (resultCollection.Count == 0)
            {
                try
                {
                    resultCollection.Refresh(true);
                    foreach (DataObjectBase member in resultCollection)
                        m_trashcan[member.Identification()] = member;
                }
                catch (Exception ex)
                {
                    // A failed refresh is logged and swallowed; the caller then sees null as if
                    // the trashcan were empty.
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            // Return the collection if we found any members
            if (resultCollection.Count == 0)
                return null;
            else
                return resultCollection;
        }

        /// <summary>
        /// Return the type of the collection
        /// </summary>
        /// <returns>A string containing the type of objects contained in this collection</returns>
        public override string ObjectType()
        {
            // This type name is also what the exceptions thrown by this collection report.
            return "ProjectOrModelRolePermission";
        }

        /// <summary>
        /// Return the name of Identification column
        /// </summary>
        /// <returns>A string containing the name of Identification column in the database</returns>		
		internal override string IdentificationColumn()
		{
			return "ID";
		}

        /// <summary>
        /// Checks if the objects stored in this collection are SSO members
        /// </summary>
        /// <returns>True if the objects are SSO members, false otherwise</returns>
        internal override bool IsSsoMember()
        {
            return false;
        }

        /// <summary>
        /// Verifies if this collection allows multiple type of parent objects
        /// </summary>
        /// <returns>True if the member of this collection can have different types of parents, false otherwise</returns>
        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// Verifies if this collection object allows checkout
        /// </summary>
        /// <returns>True if the member of this collection allows checkout, false otherwise</returns>
        internal override bool CheckoutEnabled()
        {
            return true;
        }

        /// <summary>
        /// Create a new member, and initialize it.
        /// </summary>
        /// <param name="dr">
        /// The database row used to initialize the member
        /// </param>
        /// <returns>
        /// A DataObjectBase containing the member
        /// </returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The identification column must hold text parsable as a Guid; otherwise the Guid
			// constructor throws.
			Guid ID=new Guid(dr[IdentificationColumn()].ToString());
			ApplicationBookingStoreRolePermission member=this.Root().Factory.CreateApplicationBookingStoreRolePermission(ID, this, this.IsReadOnly); 
			if (member!=null)
			{
				// The row's values are applied only to a member that is not already valid and not
				// checked out, so local changes on a checked-out member are kept.
				if (!member.IsValid && !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
                // Status and post-initialization failures, such as a missing or non-numeric
                // StampStatus column, are ignored and the member is still returned.
                try
                {
                    EObjectStatus oldStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                    member.InitStatus(oldStatus, false);
                    member.PostInitialize();
                }
                catch (Exception)
                {
                }
			}
			return member;
		}


		#endregion 

		#region Public methods

		/// <summary>
		/// Create a new ID, and add this new member to the ApplicationBookingStoreRolePermissions collection. 
		/// </summary>
		/// <returns>An instance of ApplicationBookingStoreRolePermission</returns>
		public ApplicationBookingStoreRolePermission Add()
		{
            // A fresh Guid is generated for each call, so repeated calls always add distinct
            // members.
            return Add(Guid.NewGuid());
		}
        
		/// <summary>
		/// Add a new ApplicationBookingStoreRolePermission object (using the given Id) to this collection
		/// </summary>
        /// <param name="id">The id of the new object to add</param>
		/// <returns>The new ApplicationBookingStoreRolePermission object added to this collection</returns>
		public ApplicationBookingStoreRolePermission Add(Guid id)
		{
			OnAccess();
			ApplicationBookingStoreRolePermission member=null; 
			// A read-only collection throws instead of creating a member.
			if (!IsReadOnly)
			{  
				member = this.Root().Factory.CreateApplicationBookingStoreRolePermission(id, this, this.IsReadOnly); 
				if (member!=null)
				{
					// The member is marked new before linking and post-initialization, matching
					// the order used when loading from a row.
					member.InitStatus(EObjectStatus.New, true);
					// The back reference is set only when the parent is a role; with other parent
					// types it is left unset.
					if(m_Parent is ApplicationBookingStoreRole)
					{
						member.ApplicationBookingStoreRole= (ApplicationBookingStoreRole)(object)m_Parent ;
					}
					member.PostInitialize();
 					AddMemberToCollection(member);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			// Null when the factory returns no member; nothing is then added.
			return member;
		}
        #endregion

        #region Enumerators

        /// <summary>
        /// Enumerator for ApplicationBookingStoreRolePermissions
        /// </summary>
        public class ApplicationBookingStoreRolePermissionsEnumerator
        {
            #region Base enumerator

            private IEnumerator baseEnumerator;

            #endregion
           
            /// <summary>
            /// Constructor
            /// </summary>
			/// <param name="baseEnum">An instance of an enumerator to enumerate the collection</param>
			public ApplicationBookingStoreRolePermissionsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary>
            /// Move to the next object in the collection
            /// </summary>
			/// <returns>True if the move succedeed, false otherwise</returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Current member of the collection being enumerated
            /// </summary>
            public ApplicationBookingStoreRolePermission Current
            {
                get
                {
                   object current = baseEnumerator.Current;
                   // Base enumeration yields dictionary entries, so the member is unwrapped from
                   // the entry value.
                   return (ApplicationBookingStoreRolePermission)((DictionaryEntry)current).Value;
                }
            }

            /// <summary>
            /// Reset the enumeration
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion


    }
}
