using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Linq;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Typed collection of DatabaseProvider records. Members live in the inherited hash table
	/// m_diction keyed by Guid, with an optional position list m_orderlist and a trashcan of
	/// removed entries.
	/// </summary>
	public class DatabaseProviders : DataCollectionBase
	{
    #region Constructors


		/// <summary>
		/// This constructor should never be used by the programmer.
		/// </summary>
		protected internal DatabaseProviders(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
        }

    #endregion

    #region Properties

        /// <summary>
        /// This indexer property supports the access to the objects in the collection by means of their unique primary key.
        /// </summary>
        /// <param name="key">An Identification object (GUID) that e.g. represents the id property of a DatabaseProvider object.</param>
        public DatabaseProvider this[Guid key]
        {
            get
            {
                // Both checks run before the lookup, so a stale or not yet loaded collection is
                // brought up to date before m_diction is read.
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                // A missing key gives null unless the root is set to throw. Callers must handle
                // both outcomes.
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(
                        this.ObjectType(), key);
                }
                return (DatabaseProvider)obj; // Cast to be done when returning the object.
            }
        }

        /// <summary>
        /// Position lookup. A negative or too large index returns null and does not throw, whatever
        /// IndexerThrowsException says.
        /// </summary>
        public DatabaseProvider this[int Index]
        {
            get
            {
                int count = -1; // count will start at 0 when the loop below starts.
                DatabaseProvider current = null;
                // Without m_orderlist, positions follow hash table enumeration order, so the same
                // index may name a different member after the table changes.
                if (base.m_orderlist == null)
                {
                    // If arraylist of objects does not exist yet,
                    // it doesn't matter that much which order we take the objects in,
                    // so we just get them linearly from the collections hash table:
                    DatabaseProviders.DatabaseProvidersEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        count++;
                        current = enumerator.Current;
                        if (count == Index)
                            return current;
                    }
                }
                else
                {
                    // If m_orderlist arraylist does exist, it contains a correct order
                    // of the member objects:
                    if (Index >= base.m_orderlist.Count)
                    {
                        // But if its length is insufficient, we need to sync it up
                        // with the hash table:
                        foreach (System.Collections.DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dataobject = (DataObjectBase)de.Value;
                            Guid dataobjid = dataobject.Identification();

                            // Only ids not yet listed are appended, so positions already handed
                            // out keep their meaning. ContainsValue is a linear scan, which makes
                            // this sync cost grow with the square of the count.
                            if (!base.m_orderlist.ContainsValue(dataobjid))
                                base.m_orderlist.Add(base.m_orderlist.Count, dataobject.Identification());
                        }
                    }

                    if (Index < base.m_orderlist.Count)
                    {
                        // If the length is now sufficient, we can look up the posistion
                        // requested by the index parameter of the indexer:
                        Guid id = base.m_orderlist[Index];
                        // This goes through the Guid indexer, so a listed id that is no longer in
                        // m_diction can throw here when the root has IndexerThrowsException set.
                        return this[id];
                    }
                }
                return null;
            }
        }

    #endregion

    #region Methods

        public DatabaseProvidersEnumerator GetEnumerator()
        {
			// Every enumeration passes the same freshness and load checks as the indexers.
			CheckTimeStamp();
            OnAccess();

            return new DatabaseProvidersEnumerator(base.GetEnumerator());
        }

		/// <summary>Retrieves trashed members from the trashcan.</summary>
		public DatabaseProviders RummageTrashcan()
		{
			// Returns a separate read-only collection that holds the trashed members, or null when
			// none can be found.
			CheckTimeStamp();
			OnAccess();

			// Creating a new collection to hold the rummaged members:
			DatabaseProviders trash = new DatabaseProviders(null, true);
			// Make sure this new collection doesn't try to load rest of members from DB and overwrite:
			trash.m_isTrash = true;
			// Set root of new collection to same as this:
			trash.Root(Root());
			// Give the same filter to the new collection as this:
			trash.m_WhereClause = this.m_WhereClause;

			// Step through all entries of trashcan:
			foreach(object dt in this.m_trashcan)
			{
				// An entry with a null value is skipped. Any other type in the trashcan makes this
				// cast throw.
				DatabaseProvider dataobj = (DatabaseProvider)(((DictionaryEntry)dt).Value);
				if (dataobj != null)
					trash.m_diction.Add(dataobj.Identification(), dataobj);
			}

			// An empty trashcan may only mean it was never filled, so the trashed rows are loaded
			// from the database once.
			if (trash.Count == 0) // If we didn't rummage anything, the collection is probably empty.
			{
				try
				{ // We'll try to refresh it from DB, so we get the trashed members:
					trash.Refresh(true); // with trash = true.
					// Results are written back into this trashcan, so the next call is served from
					// memory.
					foreach(DataObjectBase dataobj in trash)
						m_trashcan[dataobj.Identification()] = dataobj;
				}
				catch(Exception e)
				{
					// A failed database refresh is only logged. The caller then gets null, the
					// same as for an empty trashcan.
					AlnoLix.Tools.Log.LOG.WriteError(e);
				}
			}

			if (trash.Count == 0) // If we still didn't rummage anything, we return null.
				return null;
			else
				return trash;
		}


        /// <summary>
        /// This indexer property supports the access to the objects in the
        /// collection by means of their name.
        /// </summary>
        public DatabaseProvider this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                // Name matching ignores case. See Name.
                DatabaseProvider mem = Name(memberName);
                if (mem == null && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(
                        this.ObjectType(), memberName);
                }
                return mem;
            }
        }

        /// <summary>Indicates whether the class contains a DatabaseProvider whith Name.</summary>
        /// <param name="name">Object Name to find</param>
        public bool ContainsName(string name)
        {
            // Enumerating here runs the same checks as GetEnumerator, which may load members from
            // the database.
            if (Name(name) == null)
                return false;
            else
                return true;
        }

		/// <summary>
		/// This method enable the user to find a specific object
		/// through its name which has to be unique.
		/// </summary>
		/// <param name="membername">Name of the object
		/// </param>
		private DatabaseProvider Name(string membername)
		{
			// A null name never matches, and neither does a member whose Name is null.
			if (membername == null)
				return null;

			DatabaseProvider mem = null;
			DatabaseProvidersEnumerator enu = this.GetEnumerator();
			while(enu.MoveNext())
			{
				mem = enu.Current;
				if (mem != null)
				{
					if (mem.Name != null)
					if (mem.Name.ToUpper().Equals(membername.ToUpper()))
						return mem;
				}
			}
			return null;
		}
        
	#endregion

	#region ObjectMeta

		/// <summary>
		/// Returns the type of the objects in the collection.
		/// </summary>
		public override string ObjectType()
		{
			return "DatabaseProvider";
		}

        internal override string IdentificationColumn()
        {
            return ("ID");
        }

        /// <summary>
        /// Indicates whether the collection requires the user to be a SS0 user.
        /// The need for SS0 membership is checked for the individual properties
        /// and not for the object list, hence this method returns false.
        /// </summary>
        internal override Boolean IsSsoMember()
        {
            return (false);
        }

        /// <summary>
        /// Indicates whether the collection type has multiple parents.
        /// When a collection has multiple parents, it is used for different lists.
        /// </summary>
        internal override bool MultipleParentType()
        {
            return (true);
        }

		/// <summary>
		/// Indicates whether this type of collections can be operated with the checkout function.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return (true);
		}

        /// <summary>
        /// Creates, initializes and returns a DatabaseProvider object.
        /// </summary>
        /// <returns>A DatabaseProvider object.</returns>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // The ID column must hold a Guid string, or the Guid constructor throws and the row is
            // rejected.
            Guid idQ = new Guid(dr[this.IdentificationColumn()].ToString());
            DatabaseProvider obj = Root().Factory.CreateDatabaseProvider(
                    idQ, this, IsReadOnly);
            // The row's data is applied only to an invalid, not checked out object, so local
            // changes on a checked out member are not overwritten.
            if (obj != null && obj.IsValid == false
                && obj.IsCheckedout == false)
            {
                obj.Refresh(dr);
            }

            // A missing or bad StampStatus is swallowed, which also skips PostInitialize for that
            // member. A null obj from the factory also ends up here and is returned as null.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus eStatus =
                    (AlnoLix.ServerAPI.Database.EObjectStatus)
                    Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(eStatus, false);
                obj.PostInitialize();
            }
            catch (Exception)
            {
            }
            return obj;
        }

    #endregion

    #region ObjectCreation

        /// <summary>
        /// This method creates a new DatabaseProvider object with a there-on-line
        /// generated unique ID and, though it is not persistent until saved, adds 
        /// it to the collection.
        /// </summary>
        /// <returns>A DatabaseProvider object.</returns>
        public DatabaseProvider Add()
        {
            return (Add(Guid.NewGuid()));
        }

        /// <summary>
        /// This method creates a new DatabaseProvider object with the specified ID and, 
        /// though it is not persistent until saved, adds it to the collection.
        /// </summary>
        /// <param name="id">A DatabaseProvider object's id field.</param>
        /// <returns>A DatabaseProvider object.</returns>
        public DatabaseProvider Add(Guid id)
        {
            OnAccess();
            DatabaseProvider obj = null;
            // A read-only collection throws instead of returning null, but a writable one can
            // still return null when the factory gives none.
            if (IsReadOnly == false)
            {
                obj = Root().Factory.CreateDatabaseProvider(id, this, IsReadOnly);
                if (obj != null)
                {
                // The Create status marks the object as new, so it is not persistent until it is
                // saved.
                obj.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
                obj.PostInitialize();
                AddMemberToCollection(obj);
                }
            }
            else
                throw new CollectionIsReadOnlyException(this.ObjectType());
            return obj;
        }

	#endregion

    #region Classes
	
		/// <summary>
		/// Typed wrapper over the hash table enumerator. Each element must be a DictionaryEntry
		/// whose value is a DatabaseProvider.
		/// </summary>
		public class DatabaseProvidersEnumerator 
		{
			private System.Collections.IEnumerator baseEnumerator;

			public DatabaseProvidersEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext ()
			{
				return this.baseEnumerator.MoveNext ();
			}
			public DatabaseProvider Current
			{
				get
				{
                    object obj = baseEnumerator.Current;
                    return (DatabaseProvider)((System.Collections.DictionaryEntry)obj).Value;
				}	
			}

			public void Reset ()
			{
				this.baseEnumerator.Reset ();
			}
		}
	
	#endregion
    }
}
