using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    /// <summary>
    /// *** Auto generated class. DO NOT MODIFY. ***
    /// </summary>
    public class SsoProviders : DataCollectionBase
    {
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        protected internal SsoProviders(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        public SsoProvider this[Guid key]
        {
            get
            {
                CheckTimeStamp();

                OnAccess();
                object o = m_diction[key];
                // A missing key returns null unless the root is configured to make the indexer
                // throw.
                if (o == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (SsoProvider)o;
            }
        }

        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        public SsoProvider this[int Index]
        {
            get
            {
                int idx = -1;
                SsoProvider ssoProvider = null;
                // Without an order list, the position follows the dictionary's enumeration order
                // and can change as entries are added.
                if (m_orderlist == null)
                {
                    SsoProvidersEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        idx++;
                        ssoProvider = enumerator.Current;
                        if (idx == Index)
                        {
                            return ssoProvider;
                        }
                    }
                }
                else
                {
                    // When the index is past the known order, any members not yet listed are
                    // appended at the end, so earlier positions stay stable.
                    if (Index >= m_orderlist.Count)
                    {
                        // add all items from m_diction to m_orderlist that doesn't exist already
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase obj = (DataObjectBase)entry.Value;
                            Guid memberId = obj.Identification();
                            if (!m_orderlist.ContainsValue(memberId))
                            {
                                // The key is the current count, so positions stay contiguous from
                                // 0; for example, with 3 listed entries the next one goes to key
                                // 3.
                                m_orderlist.Add(m_orderlist.Count, obj.Identification());
                            }
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid id = m_orderlist[Index];
                        // Resolves through the Guid indexer, so a listed id that is no longer in
                        // the dictionary follows that indexer's null-or-throw rule.
                        return this[id];
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        public SsoProvidersEnumerator GetEnumerator()
        {
            CheckTimeStamp();

            OnAccess();

            return new SsoProvidersEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        public SsoProviders RummageTrashcan()
        {
            CheckTimeStamp();

            OnAccess();

            // create an empty topboject
            SsoProviders objectColTrash = new SsoProviders(null, true);
            // The trash view is read-only, has no parent and shares this collection's root and
            // where clause, so its refresh selects the same scope.
            objectColTrash.m_isTrash = true;
            objectColTrash.Root(Root());

            // add all trashed items to this collection
            objectColTrash.m_WhereClause = m_WhereClause;
            foreach (DictionaryEntry entry in m_trashcan)
            {
                SsoProvider obj = (SsoProvider)entry.Value;
                if (obj != null)
                {
                    objectColTrash.m_diction.Add(obj.Identification(), obj);
                }
            }

            // add all items from the database only if this collection doesn't contain any trashed items yet.
            if (objectColTrash.Count == 0)
            {
                try
                {
                    objectColTrash.Refresh(true);

                    // add the new objects to the cache
                    foreach (DataObjectBase obj in objectColTrash)
                    {
                        m_trashcan[obj.Identification()] = obj;
                    }
                }
                catch (Exception ex)
                {
                    // Load failures are only logged; the caller then gets null, the same as an
                    // empty trashcan.
                    LOG.WriteError(ex);
                }
            }

            // An empty trashcan is returned as null, never as an empty collection.
            return (objectColTrash.Count > 0) ? objectColTrash : null;
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        public override string ObjectType()
        {
            return "SsoProvider";
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        internal override string IdentificationColumn()
        {
            return "ID";
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        internal override bool IsSsoMember()
        {
            return true;
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        internal override bool MultipleParentType()
        {
            return true;
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        internal override bool CheckoutEnabled()
        {
            return true;
        }
        /// <summary>
        /// *** Auto generated class. DO NOT MODIFY. ***
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // Throws if the ID column is DBNull or is not a valid Guid.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            SsoProvider obj = Root().Factory.CreateSsoProvider(id, this, IsReadOnly);
            if (obj != null)
            {
                // An object that is already valid or checked out keeps its in-memory state, so
                // pending edits are not overwritten by the database row.
                if (!obj.IsValid && !obj.IsCheckedout)
                {
                    obj.Refresh(dr);
                }
            }
            try
            {
                // If the StampStatus column is missing or invalid, the exception is swallowed and
                // both InitStatus and PostInitialize are skipped.
                EObjectStatus status;
                status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                // all methods except refresh is disallowed for non current objects
                obj.InitStatus(status, false);
                // post initialize
                obj.PostInitialize();
            }
            catch (Exception)
            { }

            return obj;
        }
        /// <summary>
        /// Add a SsoProvider to the database.
        /// </summary>
        public SsoProvider Add()
        {
            return Add(Guid.NewGuid());
        }
        /// <summary>
        /// Add a SsoProvider to the database with a new Guid as identification.
        /// </summary>
        public SsoProvider Add(Guid id)
        {
            OnAccess();

            SsoProvider obj = null;
            // The check comes before any object is created, so a read-only collection never gets a
            // partly built member.
            if (!IsReadOnly)
            {
                obj = Root().Factory.CreateSsoProvider(id, this, IsReadOnly);
                if (obj != null)
                {
                    // Marking the object as New lets it be written back on the next update without
                    // being checked out first.
                    obj.InitStatus(EObjectStatus.New, true);
                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return obj;
        }
        /// <summary>
        /// *** Auto generated class. DO ***
        /// </summary>
        public class SsoProvidersEnumerator
        {
            IEnumerator baseEnumerator;
            /// <summary>
            /// *** Auto generated class. DO ***
            /// </summary>
            public SsoProvidersEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            /// <summary>
            /// *** Auto generated class. DO ***
            /// </summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            /// <summary>
            /// *** Auto generated class. DO ***
            /// </summary>
            public SsoProvider Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (SsoProvider)((DictionaryEntry)current).Value;
                }
            }
            /// <summary>
            /// *** Auto generated class. DO ***
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
