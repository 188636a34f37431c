namespace AlnoLix.Tree
{
	#region Using
	using System;
	using System.Data;
	using System.Data.SqlClient;
	using AlnoLix.Tools;
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Config;
	using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools.Log;
    #endregion

    /// <summary>
    /// Provides access to collection of ApplicationPlanningRegisterredRolePermission entries.
    /// </summary>
    /// <remarks>
    /// <para>
    /// This collection is a snapshot of the records speicifed by the clause.
    /// </para>
    /// </remarks>	        
    public class ApplicationPlanningRegisterredRolePermissions : DataCollectionBase
    {

        #region "Constructor"

        /// <summary>
        /// Initializes collection instance.
        /// </summary>
        /// <param name="Parent">Parent object of this collection.</param>
        /// <param name="ReadOnly">Read-only collection.</param>
        protected internal ApplicationPlanningRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly):base(Parent,ReadOnly)
        {
        }

        #endregion

        #region "Public Methods"

        /// <summary>
        /// Gets indexer for accessing the collection items.
        /// </summary>
        /// <remarks>
        /// <para>
        /// This indexer is the most efficient way to access items in the collection. The property is set and aval internally using the indexer.
        /// </para>
        /// </remarks>
        public ApplicationPlanningRegisterredRolePermission this[System.Guid key]
        {
            // Items
            get 
            {
                // The timestamp check and OnAccess run before the lookup so the dictionary is
                // current and loaded.
                this.CheckTimeStamp ();
                OnAccess ();
                // A missing key yields null here; the exception below is raised only when the root
                // asks for it.
                object item = this.m_diction[key];
                if (item == null && this.Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (ApplicationPlanningRegisterredRolePermission)item;
            }
        }

        /// <summary>
        /// Gets indexer for accessing the collection items.
        /// </summary>
        /// <remarks>
        /// <para>
        /// This indexer allows position-based access to the collection. The indexing can be different each time a new Reader is obtained. Unique key-based indexing is provided by [System.Guid key] indexer, which is always valid for the item and is the most efficient way to access the item within the current context.
        /// </para>
        /// </remarks>
        public ApplicationPlanningRegisterredRolePermission this [Int32 Index]
        {
            get
            {
                int		curIdx;

                ApplicationPlanningRegisterredRolePermission retVal = null;

                // Get the required item by position
                if (this.m_orderlist == null)
                {
                    // Without an order list, positions follow enumeration order, so each lookup
                    // walks up to Index items.
                    curIdx = -1;
                    ApplicationPlanningRegisterredRolePermissionsEnumerator Enum = this.GetEnumerator ();
                    while (Enum.MoveNext ())
                    {
                        curIdx ++;
                        retVal = Enum.Current;
                        if(curIdx == Index) return retVal;
                    }
                }
                else
                {
                    // An index past the order list first appends unlisted dictionary items.
                    // Example: 3 ordered and 5 stored items give the two extras positions 3 and 4.
                    if(Index >= this.m_orderlist.Count)
                    {
                            foreach (System.Collections.DictionaryEntry item in m_diction)
                            {
                                DataObjectBase dobj = (DataObjectBase)item.Value;
                                System.Guid id = dobj.Identification();
                                if(!this.m_orderlist.ContainsValue(id))
                                {
                                    this.m_orderlist.Add(m_orderlist.Count, dobj.Identification());
                                }
                            }
                    }
                    if (Index < this.m_orderlist.Count)
                    {
                        System.Guid key = this.m_orderlist[Index];
                        return this[key];
                    }
                }
                
                // An index beyond the item count returns null instead of throwing.
                return null;
            }
        }

        /// <summary>
        /// Get enumerator for ApplicationPlanningRegisterredRolePermission collection.
        /// </summary>
        /// <remarks>
        /// Allows iteration throught collection items in foreach statement.
        /// </remarks>
        /// <returns>ApplicationPlanningRegisterredRolePermissionsEnumerator</returns>
        public ApplicationPlanningRegisterredRolePermissionsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp ();
            OnAccess ();
            return new ApplicationPlanningRegisterredRolePermissionsEnumerator (base.GetEnumerator ());
        }

        /// <summary>
        /// Gets deleted items of the collection.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Retrieves the deleted items of the collection, filtered by the where clause provided in Init method. If no deleted item is cached, they are refreshed from the database. Returns null when there are none.
        /// </para>
        /// </remarks>
        /// <returns>ApplicationPlanningRegisterredRolePermissions</returns>
        public ApplicationPlanningRegisterredRolePermissions RummageTrashcan()
        {
            this.CheckTimeStamp ();
            OnAccess ();
            
            // Declare a new collection instance
            ApplicationPlanningRegisterredRolePermissions retVal = new ApplicationPlanningRegisterredRolePermissions (null, true);
            
            // The trash copy is read-only and reuses this root and WHERE clause, so the refresh
            // below applies the same filter.
            retVal.m_isTrash = true;
            
            // Copy root reference
            retVal.Root (this.Root ());

            // Copy WHERE clause
            retVal.m_WhereClause = m_WhereClause;

            // Add available items ...
            foreach (object item in m_trashcan)
            {
                // m_trashcan entries are DictionaryEntry pairs; null values are skipped.
                ApplicationPlanningRegisterredRolePermission DO = (ApplicationPlanningRegisterredRolePermission)((System.Collections.DictionaryEntry)item).Value;
                if (DO != null)
                    retVal.m_diction.Add (DO.Identification(), DO);
            }

            // If no data has been found : refresh from database
            if (retVal.Count == 0)
            {
                try
                {
                    // The database is read only when the cache holds nothing; found items are
                    // cached in m_trashcan so later calls skip the query.
                    retVal.Refresh (true);
                    if(retVal.Count>0)
                        foreach (DataObjectBase item in retVal)
                        {
                            m_trashcan[item.Identification()] =  item;
                        }
                }
                catch (Exception ex)
                {
                    // Errors are logged and swallowed, so the caller just sees null.
                    LOG.WriteError(ex);
                }
            }

            // An empty trash gives null, never an empty collection.
            if (retVal.Count == 0) return null;

            return retVal;
        }
        #endregion

        #region "Abstract methods (implementing DataCollectionBase)"

        /// <summary>
        /// The method returns object type ("RegisterredModelRolePermission") 
        /// for the object instances stored n this collection.
        /// </summary>
        /// <returns>
        /// The method returns "RegisterredModelRolePermission".
        /// </returns>
        public override string ObjectType()
        {
            return "RegisterredModelRolePermission";
        }

        /// <summary>
        /// The method returns the name of the identification column.
        /// </summary>
        /// <returns>
        /// Method returns a name of index column.
        /// </returns>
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

        /// <summary>
        /// Creates a ApplicationPlanningRegisterredRolePermission instance from the provided data row.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Implements base class method. Never user explicitly.
        /// </para>
        /// </remarks>
        /// <param name="dr">
        /// Source data row.
        /// </param>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold a Guid string; new Guid throws on anything else, including
            // DBNull.
            System.Guid ID = new System.Guid (dr[this.IdentificationColumn()].ToString());
            ApplicationPlanningRegisterredRolePermission retVal = this.Root().Factory.CreateApplicationPlanningRegisterredRolePermission (ID, this, IsReadOnly);
            // Checked-out objects are not refreshed, so pending local edits survive a reload of
            // the collection.
            if (retVal != null && !retVal.IsValid && !retVal.IsCheckedout)
                retVal.Refresh (dr);

            // Initialize status
            try 
            {
                // A missing or unparsable StampStatus is ignored; InitStatus and PostInitialize
                // are then skipped and the object is returned as it is.
                EObjectStatus status = (EObjectStatus) Convert.ToInt32 (dr["StampStatus"]);
                retVal.InitStatus (status, false);
                retVal.PostInitialize ();
            }
            catch (Exception)
            {
            }

            return retVal;
        }
        #endregion

        public ApplicationPlanningRegisterredRolePermission Add()
        {
            // A fresh random key is generated for each new item.
            return this.Add (Guid.NewGuid());
        }

        public ApplicationPlanningRegisterredRolePermission Add(System.Guid id)
        {
            // Call this method to ensure that this collection was initialized already
            OnAccess ();
            
            ApplicationPlanningRegisterredRolePermission retVal = null;
            // If collection is not ReadOnly then add new DataObject to it
            if (!IsReadOnly)
            {
                ApplicationPlanningRegisterredRolePermission newDataObject = this.Root().Factory.CreateApplicationPlanningRegisterredRolePermission (id, this, IsReadOnly);
                if (newDataObject != null)
                {
                    // The status is set to New before the parent link and PostInitialize so both
                    // see a new object.
                    newDataObject.InitStatus (EObjectStatus.New, true);
                    // The back-reference is set only when this collection belongs to that parent
                    // type.
                    if (m_Parent is ApplicationPlanningRolePermission)
                        newDataObject.ApplicationPlanningRolePermission = (ApplicationPlanningRolePermission)m_Parent;

                    newDataObject.PostInitialize ();
                    AddMemberToCollection (newDataObject);
                    retVal = newDataObject;
                }
            }
            else
                throw new CollectionIsReadOnlyException (ObjectType());
            // Null when the factory produced no object.
            return retVal;
        }

        #region "ApplicationPlanningRegisterredRolePermissionsEnumerator class implementation"

        /// <summary>
        /// IEnumerator implementation for ApplicationPlanningRegisterredRolePermissions collection.
        /// </summary>
        /// <remarks>
        /// Shortcut to retrieving values from the collection.
        /// </remarks>
        public class ApplicationPlanningRegisterredRolePermissionsEnumerator
        {
            System.Collections.IEnumerator baseEnumerator;

            public ApplicationPlanningRegisterredRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ApplicationPlanningRegisterredRolePermission Current
            {
                get
                {
                    object item = baseEnumerator.Current;
                    // The base enumerator yields DictionaryEntry pairs; the item is their Value.
                    return (ApplicationPlanningRegisterredRolePermission) ((System.Collections.DictionaryEntry) item).Value;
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
