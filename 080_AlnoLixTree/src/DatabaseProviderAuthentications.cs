using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ServerMessages;
using AlnoLix.SharedTypes;
using AlnoLix.Tools.DataCompress;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Represents one instance or none of a "DatabaseProviderAuthentications" collection in the object repository.
    /// </summary>
    ///
    public class DatabaseProviderAuthentications : DataCollectionBase
    {
        /// <summary>
        /// Constructor for instantiation of a collection inside an object.
        /// </summary>
        ///
        /// <param name="Parent">
        /// The instance of <see cref="DataObjectBase"/> this instance belongs to.
        /// </param>
        ///
        /// <param name="ReadOnly">
        /// Boolean to indicate that this instance is only for reading, no add or delete operations are allowed.
        /// </param>
        ///
        protected internal DatabaseProviderAuthentications(DataObjectBase Parent, bool ReadOnly) :
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Gets a member of the collection by unique identification of type <see cref="Guid" />.
        /// </summary>
        ///
        public DatabaseProviderAuthentication this[Guid key]
        {
            get
            {
                // Refreshes a stale collection before the lookup, so the key is tested against
                // current server state rather than an outdated cache.
                CheckTimeStamp();
                OnAccess();
                object o = m_diction[key];
                // A missing key returns null unless the root is set to throw; callers must handle
                // both behaviours depending on that root setting.
                if (o == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }

                return (DatabaseProviderAuthentication)o;
            }
        }

        /// <summary>
        /// Gets a member of the collection by its index number.
        /// </summary>
        ///
        public DatabaseProviderAuthentication this[int Index]
        {
            get
            {
                int COUNTERINDEX = -1;
                DatabaseProviderAuthentication o = null;

                // Without an order list, position follows the dictionary's enumeration order,
                // which is not guaranteed to be stable between loads.
                if (m_orderlist == null)
                {
                    DatabaseProviderAuthenticationsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        COUNTERINDEX++;
                        o = enumerator.Current;
                        if (COUNTERINDEX == Index)
                        {
                            return o;
                        }
                    }
                }
                else
                {
                    // At this point within the if-statement, it will be next index for lazyloaded object.
                    if (Index >= m_orderlist.Count)
                    {
                        DataObjectBase cb;
                        Guid memberId;
                        // Members loaded after the order list was built are appended at the end,
                        // each once, so earlier positions keep pointing at the same Guid.
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            cb = (DataObjectBase)entry.Value;
                            memberId = cb.Identification();
                            if (!m_orderlist.ContainsValue(memberId))
                            {
                                m_orderlist.Add(m_orderlist.Count, cb.Identification());
                            }
                        }
                    }
                    //At this point within the if-statement, it will be next index for refreshed lazyloaded object.
                    if (Index < m_orderlist.Count)
                    {
                        Guid id = m_orderlist[Index];
                        return this[id];
                    }
                }
                // An index that is negative or beyond the last member gives null, never an
                // exception.
                return null;
            }
        }

        /// <summary>
        /// Gets an enumerator that can iterate all the members of a collection that are currently loaded into the program.
        /// To do this, one also need to find out what members can be loaded by the use of the
        /// <see cref="DataCollectionBase.Refresh()"/> method.
        /// </summary>
        ///
        public DatabaseProviderAuthenticationsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new DatabaseProviderAuthenticationsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Makes it possible to browse the trashcan for a collection.
        /// </summary>
        ///
        public DatabaseProviderAuthentications RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();

            // Create an empty collection as an instance of the original collection
            DatabaseProviderAuthentications coll = new DatabaseProviderAuthentications(null, true);
            // and then tell it that this should be the trashcan collection and share the root.
            coll.m_isTrash = true;
            coll.Root(Root());

            // Add criteria for selection in accordance with the current collection
            coll.m_WhereClause = this.m_WhereClause;

            // Now, move the expired members from this collection into the trashcan collection.
            DatabaseProviderAuthentication o;
            // Members already moved to this collection's trashcan are copied in first; entries
            // whose value is null are skipped.
            foreach (object ob in this.m_trashcan)
            {
                o = (DatabaseProviderAuthentication)((DictionaryEntry)(ob)).Value;
                if (o != null)
                {
                    coll.m_diction.Add(o.Identification(), o);
                }
            }

            // Last thing to do is to try to find member from trashcan in the database.
            // This is only possible if there aren't any members already.
            if (coll.Count == 0)
            {
                // Add member from trashcan, /the ghostcollection, until it can't be located in the database.
                try
                {
                    // The first time, we add the members to the ghost collection to see if the trashcan has
                    // been cleaned on the server.
                    // The last members in the trashcan will stay in the collection if the trashcan haven't
                    // been cleaned.
                    // The second and every other time, the member objects will end up expired no matter what
                    // we do, because we can't save them anywhere in the database.
                    coll.Refresh(true);
                    // Members the server still reports for the trash query are written back to
                    // this collection's trashcan, keyed by their Guid, so the next call finds them
                    // locally.
                    foreach (DatabaseProviderAuthentication member in coll)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception exp)
                {
                    // A failed server lookup is only logged; the caller then gets null as if the
                    // trashcan were empty.
                    LOG.WriteError(exp);
                }
            }

            // At last, if the collection is empty, don't bother to return an empty collection.
            if (coll.Count == 0)
            {
                // Callers must check for null rather than for an empty collection.
                return null;
            }

            return coll;
        }

        /// <summary>
        /// Returns a string containing the name of the class.
        /// </summary>
        ///
        /// <returns>
        /// The name of the class.
        /// </returns>
        ///
        /// <remarks>
        /// This function was only used by the <b>Session</b> class for error handling when collections could not be loaded.
        /// </remarks>
        ///
        public override string ObjectType()
        {
            return "DatabaseProviderAuthentication";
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

        //
        // This function returns the new member to be put in the collection.
        //
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // This class only contains members with Guid as an identification, so we get it like this.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            // Use the current factory, stored at the root, to create the new object
            DatabaseProviderAuthentication o = Root().Factory.CreateDatabaseProviderAuthentication(id, this, IsReadOnly);
            // Refresh the member, if the object contains data
            if (o != null)
            {
                // An object that is already valid or checked out keeps its in-memory values and is
                // not overwritten from the row.
                if (!o.IsValid && !o.IsCheckedout)
                {
                    o.Refresh(dr);
                }
            }
            try
            {
                // A row without a usable StampStatus column lands in the empty catch, which also
                // skips PostInitialize for that member.
                EObjectStatus intStatusLazy = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                o.InitStatus(intStatusLazy, false);
                // Tell member object that its initialization is done
                o.PostInitialize();
            }
            catch (Exception)
            {
            }
            // Return the new member
            return o;
        }

        /// <summary>
        /// Adds a new member to the collection.
        /// </summary>
        ///
        public DatabaseProviderAuthentication Add()
        {
            return Add(Guid.NewGuid());
        }

        /// <summary>
        /// Adds a new member to the collection.
        /// By use of this method, the collection is forced to not create a new identification of the object.
        /// </summary>
        ///
        public DatabaseProviderAuthentication Add(Guid id)
        {
            OnAccess();
            DatabaseProviderAuthentication o = null;
            // Read-only collections, such as the trashcan view, reject Add with an exception
            // instead of returning null.
            if (!IsReadOnly)
            {
                // Use the current factory, stored at the root, to create the new object
                o = Root().Factory.CreateDatabaseProviderAuthentication(id, this, IsReadOnly);
                if (o != null)
                {
                    // Set modified status for the member
                    o.InitStatus(EObjectStatus.New, true);
                    // Set the reference to the parent.
                    if (m_Parent is DatabaseProvider)
                    {
                        // The parent link is set only when this collection hangs under a
                        // DatabaseProvider; under any other parent it is left unset.
                        o.DatabaseProvider = (DatabaseProvider)m_Parent;
                    }
                    // Tell member object that its initialization is done
                    o.PostInitialize();
                    // Add object to the collection
                    AddMemberToCollection(o);
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return o;
        }

        /// <summary>
        /// Emumerator implementation. Returns objects from the collection.
        /// </summary>
        ///
        public class DatabaseProviderAuthenticationsEnumerator
        {
            private readonly IEnumerator baseEnumerator;

            /// <summary>
            /// An instance of <see cref="IEnumerator"/>
            /// </summary>
            ///
            public DatabaseProviderAuthenticationsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            /// <summary>
            /// Inherited from old <b>IEnumerator</b> interface.
            /// </summary>
            ///
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Returns the current <see cref="DatabaseProviderAuthentication">DatabaseProviderAuthentication</see> object from the collection.
            /// </summary>
            ///
            public DatabaseProviderAuthentication Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (DatabaseProviderAuthentication)((DictionaryEntry)current).Value;
                }
            }

            /// <summary>
            /// Inherited from old <b>IEnumerator</b> interface.
            /// </summary>
            ///
            public void Reset()
            {
                baseEnumerator.Reset();
            }

        }

    }
}
