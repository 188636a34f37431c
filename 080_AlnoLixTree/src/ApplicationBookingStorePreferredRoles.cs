/*
 * Typed collection of ApplicationBookingStorePreferredRole objects keyed by their Guid, built on
 * DataCollectionBase. The indexer and the enumerator call CheckTimeStamp and OnAccess before
 * touching m_diction. Members come in either through CreateMember, which turns a loaded DataRow
 * into an object via the root's factory, or through Add, which makes a new one. RummageTrashcan
 * exposes deleted members as a separate read-only collection, with its contents kept in
 * m_trashcan.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection of ApplicationBookingStorePreferredRole objects.
    /// </summary>
    public class ApplicationBookingStorePreferredRoles : DataCollectionBase
    {
        #region Constructor/Finalize
        protected internal ApplicationBookingStorePreferredRoles(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        #endregion
        #region Indexer
        public ApplicationBookingStorePreferredRole this[System.Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                // A missing key yields null, unless the root is set to make indexers throw; then
                // the exception names the object type and the key.
                if (obj == null && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ApplicationBookingStorePreferredRole)obj;
            }
        }
        public ApplicationBookingStorePreferredRole this[int Index]
        {
            get
            {
                int position = -1;
                // Without an order list, positions follow the dictionary's enumeration order.
                if (m_orderlist == null)
                {
                    ApplicationBookingStorePreferredRolesEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        position++;
                        if (position == Index)
                        {
                            return enumerator.Current;
                        }
                    }
                }
                else
                {
                    // When the index is past the ordered IDs, members not yet listed are appended
                    // at the next positions. Example: with two ordered IDs and a third member in
                    // the dictionary, Index 2 adds that member's ID at key 2 and returns it.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)entry.Value;
                            if (!m_orderlist.ContainsValue(member.Identification()))
                            {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        // Resolves through the Guid indexer, so the time stamp check and the
                        // IndexerThrowsException rule apply here too.
                        return this[m_orderlist[Index]];
                    }
                }
                return null;
            }
        }
        #endregion
        public ApplicationBookingStorePreferredRolesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ApplicationBookingStorePreferredRolesEnumerator(base.GetEnumerator());
        }
        /// <summary>
        /// Returns the deleted members of this collection, or null when there are none.
        /// </summary>
        public ApplicationBookingStorePreferredRoles RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash collection has no parent and is read-only. It shares this collection's
            // root and where clause, so its own refresh runs with the same filter.
            ApplicationBookingStorePreferredRoles trash = new ApplicationBookingStorePreferredRoles(null, true);
            trash.m_isTrash = true;
            trash.Root(this.Root());
            trash.m_WhereClause = m_WhereClause;
            foreach (object entry in m_trashcan)
            {
                ApplicationBookingStorePreferredRole member = (ApplicationBookingStorePreferredRole)((DictionaryEntry)entry).Value;
                if (member != null)
                {
                    trash.m_diction.Add(member.Identification(), member);
                }
            }
            // Storage is asked only when m_trashcan gave nothing. The loaded members are copied
            // into m_trashcan so that later calls reuse them; errors are logged and the empty
            // result stands.
            if (trash.Count == 0)
            {
                try
                {
                    trash.Refresh(true);
                    foreach (DataObjectBase member in trash)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception ex)
                {
                    Log.LOG.WriteError(ex, new string[0]);
                }
            }
            // An empty trash is returned as null, not as an empty collection.
            if (trash.Count == 0)
            {
                return null;
            }
            return trash;
        }
        public override string ObjectType()
        {
            return "PreferredModelRoleAuthorizationObject";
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
            // The ID column text must parse as a Guid; otherwise the Guid constructor throws
            // before any object is created.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ApplicationBookingStorePreferredRole obj = this.Root().Factory.CreateApplicationBookingStorePreferredRole(id, this, IsReadOnly);
            // Row data is applied only to an object that is neither valid yet nor checked out, so
            // an object already holding data or local edits keeps it.
            if (obj != null && !obj.IsValid && !obj.IsCheckedout)
            {
                obj.Refresh(dr);
            }
            try
            {
                // The status comes from the StampStatus column. Any failure here, including a
                // missing column or a null object from the factory, is ignored, and obj is
                // returned as it stands.
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(status, false);
                obj.PostInitialize();
            }
            catch (Exception)
            {
            }
            return obj;
        }
        public ApplicationBookingStorePreferredRole Add()
        {
            return Add(Guid.NewGuid());
        }
        public ApplicationBookingStorePreferredRole Add(Guid id)
        {
            OnAccess();
            ApplicationBookingStorePreferredRole result = null;
            // Read-only collections refuse new members with CollectionIsReadOnlyException.
            if (!IsReadOnly)
            {
                ApplicationBookingStorePreferredRole obj = this.Root().Factory.CreateApplicationBookingStorePreferredRole(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus((EObjectStatus)3, true);
                    // When the owner is an ApplicationBookingStore, the new member is linked to it
                    // before PostInitialize and before it joins the collection.
                    if (m_Parent is ApplicationBookingStore)
                    {
                        obj.ApplicationBookingStore = (ApplicationBookingStore)m_Parent;
                    }
                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                    result = obj;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return result;
        }
        public class ApplicationBookingStorePreferredRolesEnumerator
        {
            private IEnumerator baseEnumerator;
            public ApplicationBookingStorePreferredRolesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ApplicationBookingStorePreferredRole Current
            {
                get
                {
                    // Unwraps the DictionaryEntry from the base enumerator and casts its Value.
                    return (ApplicationBookingStorePreferredRole)((DictionaryEntry)baseEnumerator.Current).Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
