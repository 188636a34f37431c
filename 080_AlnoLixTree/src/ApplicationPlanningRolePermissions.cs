/*
 * Holds the role-permission members under one parent as a typed collection over the
 * DataCollectionBase dictionary. Reads by Guid, by position or through the typed enumerator first
 * call CheckTimeStamp and OnAccess so the base can update the members. CreateMember turns data
 * rows into members and takes each member's status from the StampStatus column. Add builds a new
 * member through the root's factory, links it to the parent when that parent is an
 * ApplicationPlanningRole, and registers it. RummageTrashcan returns a read-only view of deleted
 * members and falls back to a database refresh when the in-memory trashcan is empty.
 */
using System;
using AlnoLix.ReplicationAPI.Database;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Kernel;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Aggregation ApplicationPlanningRolePermissions
    /// </summary>
    public class ApplicationPlanningRolePermissions : DataCollectionBase
    {
        #region Constructor

        protected internal ApplicationPlanningRolePermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}

        #endregion // constructor

        #region Indexer

        /// <summary>
        /// Indexer
        /// </summary>
        public ApplicationPlanningRolePermission  this[System.Guid key] 
        { 
            // A key with no member returns null, unless the root has IndexerThrowsException set,
            // in which case MemberDoesNotExistOrIsNotAccessibleException is raised.
            get 
            {
                CheckTimeStamp();
                this.OnAccess();
                object obj = m_diction[key]; 
                
                if((obj == null) && (this.Root().IndexerThrowsException))
                    throw new AlnoLix.Tree.MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                
                return (ApplicationPlanningRolePermission)obj;
            }
        }

        /// <summary>
        /// Indexer
        /// </summary>
        public ApplicationPlanningRolePermission  this[int Index]
        {
            // Without an order list, the Index-th member is found by walking the dictionary, and a
            // negative or too large Index gives null. With an order list, the position maps to an
            // identification and goes through the Guid indexer.
            get  
            {
                int i = -1; // index
                ApplicationPlanningRolePermission obj = null;

                // Unordered list?
                if (m_orderlist == null) {
                    // Enumerate to access Index item
                    ApplicationPlanningRolePermissionsEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext()) 
                    {
                        i++;
                        obj = enumerator.Current;

                        if (i==Index)
                            return obj;
                    }
                } else {
                    // Sync needed?
                    if (Index >= m_orderlist.Count) 
                    {
                        // An Index beyond the order list means unrecorded dictionary members
                        // exist, so each missing identification is appended with the current count
                        // as its position. For example, three recorded ids plus one new member
                        // give that member position 3.
                        foreach(DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase tmpObj = (DataObjectBase)entry.Value;
                            System.Guid tmpObjId = tmpObj.Identification();
                            if (!m_orderlist.ContainsValue(tmpObjId))
                                m_orderlist.Add(m_orderlist.Count,tmpObj.Identification());
                        }
                    }

                    // Synced
                    if (Index < m_orderlist.Count) 
                    {
                        // Explore indirect dictionary
                        System.Guid tmpId = m_orderlist[Index];
                        return this[tmpId];
                    }
                }
                
                // E.O.F.
                return null;
            }
        }
        #endregion //Indexer

        #region GetEnumerator

        /// <summary>
        /// method GetEnumerator
        /// </summary>
        public ApplicationPlanningRolePermissionsEnumerator GetEnumerator()
        {
            // The refresh happens before the base enumerator is taken, so enumeration sees the
            // updated members.
            CheckTimeStamp();
            this.OnAccess();
            return new ApplicationPlanningRolePermissionsEnumerator(base.GetEnumerator());
        }
        #endregion //GetEnumerator

        #region RummageTrashcan

        /// <summary>
        /// method RummageTrashcan
        /// </summary>
        public ApplicationPlanningRolePermissions RummageTrashcan()
        {
            CheckTimeStamp();
            this.OnAccess();

            // The trash view is read-only and parentless, but it copies this root and where clause
            // so its own Refresh works with the same root and filter.
            ApplicationPlanningRolePermissions coll = new ApplicationPlanningRolePermissions(null, true);
			coll.m_isTrash = true;
			coll.Root(this.Root());
			coll.m_WhereClause = this.m_WhereClause;
			
			ApplicationPlanningRolePermission temp;
			// Trashcan entries whose value is null are left out, and the rest are keyed by
			// identification in the view.
			foreach (DictionaryEntry entry in m_trashcan)
			{
				temp = (ApplicationPlanningRolePermission)entry.Value;
                
				if (temp != null)
				{
					coll.m_diction.Add(temp.Identification(), temp);
				}
			}

            // Still empty?
            if (coll.Count == 0)
            {
                // Reached only when the trashcan gave nothing. Members found by the refresh are
                // cached back into this collection's trashcan so later calls can serve them from
                // memory, and a failure is logged, not rethrown.
                try 
                {
                    coll.Refresh(true);
                    foreach(DataObjectBase obj in coll) 
                    {
                        m_trashcan[obj.Identification()] = obj;
                    }
                }
                catch(Exception exc)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(exc);
                }
            }

            // No deleted member gives null, not an empty collection.
            if (coll.Count == 0)
            {
                return null;
            }
            return coll;
        }
        #endregion //RummageTrashcan

        #region Method ObjectType

		// Return Type of Collection
		/// <summary>
		/// Return Type of Collection
		/// </summary>
		public override string ObjectType()
		{
			return "ProjectOrModelRolePermission";
		}
        #endregion //ObjectType

		#region Method IdentificationColumn
		
		// Returns Name of Column
		/// <summary>
		/// Returns Name of Column
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
				#endregion //IdentificationColumn
		

		#region Method IsSsoMember
		
		// SSO Members
		/// <summary>
		/// SSO Members
		/// </summary>
		internal override bool IsSsoMember()
		{
			return false;
		}
		#endregion //IsSsoMember
		

		#region Method MultipleParentType

		/// <summary>
		/// MultipleParentType
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}
        #endregion //MultipleParentType

        #region Method CheckoutEnabled

		// Enable Checkout (for Lazy Loaded Objects)
		/// <summary>
		/// Enable Checkout (for Lazy Loaded Objects)
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			// Unlike the activity-log collection, members of this collection report checkout as
			// enabled.
			return true;
		}
        #endregion //CheckoutEnabled

        #region Proprietary section

        #endregion //propietary

        #region Method CreateMember

        /// <summary>
        /// The identification column is parsed with the Guid constructor, which throws on a
        /// non-Guid string. The row refresh runs only for a member that is neither valid nor
        /// checked out, so values the factory returns already loaded are kept.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid id = new System.Guid (dr[IdentificationColumn()].ToString());

			// Attach member
			ApplicationPlanningRolePermission obj = this.Root().Factory.CreateApplicationPlanningRolePermission(id, this, this.IsReadOnly);
			if (obj != null)
			{
				// Refresh from Database? (still needed?)
				if (!obj.IsValid && !obj.IsCheckedout) obj.Refresh(dr);

				// Status verwalten
				try
				{
					// The status comes from the row's StampStatus column as an integer cast to
					// EObjectStatus. A missing column, a non-numeric value, or a failure in
					// InitStatus or PostInitialize is swallowed, and the member is still returned.
					EObjectStatus tmpState = (EObjectStatus) System.Convert.ToInt32(dr["StampStatus"]);
					obj.InitStatus( tmpState, false);

					// Indicate completed loading
					obj.PostInitialize();
				}
				catch (Exception)
				{
				}
			}

			// Return
			return obj;
		}
        #endregion //CreateMember

        #region Method Add()

        /// <summary>
        /// method Add()
        /// </summary>
        public ApplicationPlanningRolePermission Add()
        {
            return this.Add(System.Guid.NewGuid());
        }
        #endregion //Add

        #region Method Add(System.Guid)

        /// <summary>
        /// method Add(System.Guid)
        /// </summary>
        public ApplicationPlanningRolePermission Add(System.Guid id)
        {
            // A null from the factory returns null and leaves the collection unchanged; the
            // parameterless Add supplies a fresh Guid.
            this.OnAccess();
            ApplicationPlanningRolePermission obj = null;
            if (!this.IsReadOnly)
            {	
                ApplicationPlanningRolePermission objTmp = this.Root().Factory.CreateApplicationPlanningRolePermission(id, this, this.IsReadOnly);
                if (objTmp != null)
				{
					objTmp.InitStatus( EObjectStatus.New, true);
					// The role link is set only when the parent really is an
					// ApplicationPlanningRole, and it is set before PostInitialize. Under any
					// other parent the new member keeps no role.
					if (m_Parent is ApplicationPlanningRole)
						objTmp.ApplicationPlanningRole = (ApplicationPlanningRole) m_Parent;

					objTmp.PostInitialize();

                    // Als Member dem Enumerator zufuegen
                    this.AddMemberToCollection(objTmp);

                    // return created object
					obj = objTmp;
                }
              } else {
                // A read-only collection always throws here instead of returning null.
                throw new AlnoLix.Tree.CollectionIsReadOnlyException(this.ObjectType());
            }
            return obj;
        }
        #endregion //Add

        #region Enumerator

        /// <summary>
        /// Typed enumerator of the collection
        /// </summary>
        public class ApplicationPlanningRolePermissionsEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public ApplicationPlanningRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ApplicationPlanningRolePermission Current
            {
                get
                {
                    // The base enumerator must yield DictionaryEntry items holding
                    // ApplicationPlanningRolePermission values; otherwise the casts throw
                    // InvalidCastException.
                    return (ApplicationPlanningRolePermission)((DictionaryEntry)baseEnumerator.Current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion //Enumerator
    }
}
