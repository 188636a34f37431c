/*
 * Holds the role-authorization objects of one parent, stored in m_diction by their Guid and read
 * through a Guid indexer, a positional indexer or a typed enumerator. The Guid indexer,
 * GetEnumerator and RummageTrashcan first call CheckTimeStamp and then OnAccess; the positional
 * indexer reaches that same pair through GetEnumerator or the Guid indexer. CreateMember turns a
 * DataRow into an object through the root factory and applies the row's StampStatus. Add builds a
 * new object, marks it New, links it to the parent when the parent is an AleaRole and then adds
 * it. RummageTrashcan gathers the logically deleted objects into a separate read-only collection.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.SSOAuthentication;
using AlnoLix.ServerConnect;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.SvrInformation;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Summary description for AleaRoleAuthorizationObjects.
    /// </summary>
    public class AleaRoleAuthorizationObjects : DataCollectionBase
    {
        #region Constructors

        /// <summary>
        /// Parent may be null; RummageTrashcan builds its result collection this way.
        /// </summary>
        protected internal AleaRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        #endregion


        #region Public Index
        public AleaRoleAuthorizationObject this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                // A missing key gives null, which is returned to the caller unless
                // Root().IndexerThrowsException is set.
                object obj = m_diction[key];
                if (obj == null && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (AleaRoleAuthorizationObject)obj;
            }
        }

        public AleaRoleAuthorizationObject this[int Index]
        {
            get
            {
                // Counting starts at -1, so Index 0 returns the first item; an Index that is
                // negative or past the end returns null when m_orderlist is null.
                int i = -1;
                AleaRoleAuthorizationObject obj = null;
                if (m_orderlist == null)
                {
                    AleaRoleAuthorizationObjectsEnumerator enumerator = this.GetEnumerator();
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
                    // Init m_orderlist with all loaded Items
                    if (Index >= m_orderlist.Count)
                    {
                        // ... but m_diction.Values gives everytime different order ???
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)de.Value;
                            // Only ids not yet listed are appended, each under the key
                            // m_orderlist.Count, so the keys stay 0..n-1 with no gaps. Example:
                            // two listed ids and four loaded items give the two new ids keys 2 and
                            // 3.
                            if (!m_orderlist.ContainsValue(member.Identification()))
                            {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                    }
                    // An Index still beyond the list after extending it falls through to null.
                    if (Index < m_orderlist.Count)
                    {
                        Guid id = m_orderlist[Index];
                        // Going through the Guid indexer applies the same access checks and the
                        // IndexerThrowsException rule to positional lookups.
                        return this[id];
                    }
                }
                return null;
            }
        }

        new public AleaRoleAuthorizationObjectsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // The base enumerator yields DictionaryEntry items; the wrapper unwraps them to typed
            // objects.
            return new AleaRoleAuthorizationObjectsEnumerator(base.GetEnumerator());
        }
        #endregion

        #region RummageTrashcan
        /// <summary>
        /// Retrieves all deleted objects of this type.<br></br>
        /// <br></br>
        /// <b>Note:</b> The functionality is not available for all object types.
        /// </summary>
        /// <returns>
        /// <para>
        /// <b>AleaRoleAuthorizationObjects</b> A collection containing AleaRoleAuthorizationObject's which have been logically deleted.
        /// </para>
        /// </returns>
        public AleaRoleAuthorizationObjects RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            AleaRoleAuthorizationObjects allobj;
            // The result is read-only, has no parent, is flagged as trash and shares this
            // collection's root and where clause.
            allobj = new AleaRoleAuthorizationObjects(null, true);
            allobj.m_isTrash = true;
            allobj.Root(this.Root());
            allobj.m_WhereClause = m_WhereClause;
            AleaRoleAuthorizationObject obj;
            // fill all new ones, copy others from cache
            foreach (object entry in this.m_trashcan)
            {
                obj = (AleaRoleAuthorizationObject)((DictionaryEntry)entry).Value;
                // Null entries in m_trashcan are skipped; the others are reused as they are.
                if (obj != null)
                { // in cache, take values from cache
                    allobj.m_diction.Add(obj.Identification(), obj);
                }
            }
            // The data source is queried only when no trash entries were found. Objects found
            // there are recorded in m_trashcan, so the next call takes the first path. A failing
            // refresh is logged, not rethrown.
            if (allobj.Count == 0)
            { // are there any new?
                try
                {
                    allobj.Refresh(true);
                    // mark all new objects as beeing in the trashcan
                    foreach (DataObjectBase member in allobj)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception e)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(e);
                }
            }
            // An empty result gives null rather than an empty collection.
            if (allobj.Count == 0) return null;
            return allobj;
        }
        #endregion

        #region Overridden Methodes
        public override string ObjectType()
        {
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

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // A value in the ID column that is not a valid Guid string throws here, before any
            // object is created.
            Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
            AleaRoleAuthorizationObject obj = this.Root().Factory.CreateAleaRoleAuthorizationObject(id, this, IsReadOnly);
            // Row values are applied only to an object that is neither valid nor checked out, so
            // the state of a cached or checked-out object is not replaced by the row.
            if ((obj != null) && (!obj.IsValid) && (!obj.IsCheckedout))
            {
                obj.Refresh(dr);
            }
            try
            {
                // Any exception while reading StampStatus, converting it or initializing the
                // object is ignored, and the object is returned as it stands.
                EObjectStatus stat = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(stat, false);
                obj.PostInitialize();
            }
            catch (Exception)
            {
            }
            return obj;
        }
        #endregion

        #region Add
        /// <summary>
        /// Creates a new <see cref="AleaRoleAuthorizationObject"/> object and adds it to this collection. 
        /// </summary>
        /// <returns>
        /// The new created AleaRoleAuthorizationObject.
        /// </returns>
        public AleaRoleAuthorizationObject Add()
        {
            // Each call uses a fresh random Guid as the new object's identification.
            return Add(System.Guid.NewGuid());
        }

        /// <summary>
        /// Creates a new <see cref="AleaRoleAuthorizationObject"/> object and adds it to this collection. 
        /// </summary>
        /// <returns>
        /// The new created AleaRoleAuthorizationObject.
        /// </returns>
        public AleaRoleAuthorizationObject Add(Guid id)
        {
            OnAccess();
            AleaRoleAuthorizationObject obj = null;
            if (!IsReadOnly)
            {
                obj = this.Root().Factory.CreateAleaRoleAuthorizationObject(id, this, this.IsReadOnly);
                if (obj != null)
                {
                    // The New status is set before the AleaRole assignment, so the property setter
                    // runs on an object already marked New.
                    obj.InitStatus(EObjectStatus.New, true);
                    // Initialize relationships
                    if (m_Parent is AleaRole)
                    {
                        // For other parent types the role reference stays Guid.Empty, and reading
                        // AleaRole would throw.
                        obj.AleaRole = (AleaRole)m_Parent;
                    }
                    obj.PostInitialize();
                    this.AddMemberToCollection(obj);
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }
            return obj;
        }
        #endregion

        #region Enumerator
        public class AleaRoleAuthorizationObjectsEnumerator
        {
            #region -- private Member --
            private IEnumerator baseEnumerator;


            #endregion
            #region -- constructors --

            public AleaRoleAuthorizationObjectsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            #endregion
            #region -- methodes --
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public AleaRoleAuthorizationObject Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Current is valid only after MoveNext has returned true, as with the wrapped
                    // enumerator.
                    return (AleaRoleAuthorizationObject)((DictionaryEntry)current).Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
            #endregion
        }
        #endregion
    } // end of collection
}
