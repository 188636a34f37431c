/*
 * Collection of SsoCustomGroup objects built on DataCollectionBase, which keeps the members in
 * m_diction keyed by their Guid. Lookups by key, name and identifier call CheckTimeStamp and
 * OnAccess, either directly or through GetEnumerator, before they read members. Name and
 * identifier searches are case-insensitive linear scans. CreateMember turns a data row into a
 * group through the root's factory, and Add creates a new group in status New. RummageTrashcan
 * returns the removed groups as a separate read-only collection.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Data;
using AlnoLix.Tools.SSO;

namespace AlnoLix.Tree
{
    public class SsoCustomGroups : DataCollectionBase
    {
        protected internal SsoCustomGroups(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

        #region Public Properties(all properties must be done in agro-mode)

        public SsoCustomGroup this[Guid key]
        {
            get
            {
                this.CheckTimeStamp();
                this.OnAccess();
                object retVal = this.m_diction[key];
                // A missing key throws only when the root's IndexerThrowsException is set;
                // otherwise the indexer returns null.
                if (retVal == null && this.Root().IndexerThrowsException)
                {
                    throw (new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key));
                }
                return (SsoCustomGroup)retVal;
            }
        }
        public SsoCustomGroup this[int Index]
        {
            get
            {
                int curIndex = -1;
                SsoCustomGroup curObj = null;
                // Without an order list, position follows the enumeration order of m_diction.
                if (this.m_orderlist == null)
                {
                    SsoCustomGroupsEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        ++curIndex;
                        curObj = enumerator.Current;
                        if (curIndex == Index)
                        {
                            return curObj;
                        }
                    }
                }
                else
                {
                    // When Index reaches past the order list, every member not yet listed is
                    // appended at the next free position, in enumeration order. Example: the list
                    // holds 3 IDs and the collection 5 members; Index 4 appends the two missing
                    // IDs at positions 3 and 4 and then returns the member at position 4.
                    if (Index >= this.m_orderlist.Count)
                    {
                        foreach (System.Collections.DictionaryEntry de in this.m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)de.Value;
                            Guid guid = dob.Identification();
                            if (!m_orderlist.ContainsValue(guid))
                                this.m_orderlist.Add(m_orderlist.Count, dob.Identification());
                        }
                    }
                    if (Index < this.m_orderlist.Count)
                    {
                        Guid guid = this.m_orderlist[Index];
                        // The member is fetched through the Guid indexer, so the missing-key rule
                        // of that indexer applies here too.
                        return this[guid];
                    }
                }
                return null;
            }
        }
        public new SsoCustomGroupsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new SsoCustomGroupsEnumerator(base.GetEnumerator());
        }
        public SsoCustomGroups RummageTrashcan()
        {
            this.CheckTimeStamp();
            this.OnAccess();

            // The result has no parent, is read-only and marked as trash, and shares this
            // collection's root and where clause.
            SsoCustomGroups retVal = new SsoCustomGroups(null, true);
            retVal.m_isTrash = true;
            retVal.Root(this.Root());
            retVal.m_WhereClause = this.m_WhereClause;
            foreach (object XObj in this.m_trashcan)
            {
                SsoCustomGroup obj = (SsoCustomGroup)((System.Collections.DictionaryEntry)XObj).Value;
                if (obj != null)
                    retVal.m_diction.Add(obj.Identification(), obj);
            }
            // When nothing is cached in m_trashcan, the trash view reloads through Refresh(true).
            // Each group it finds is stored back in this collection's trashcan by ID, so the next
            // call can reuse it. A failure is logged rather than thrown.
            if (retVal.Count == 0)
            {
                try
                {
                    retVal.Refresh(true);
                    foreach (DataObjectBase dob in retVal)
                    {
                        m_trashcan[dob.Identification()] = dob;
                    }
                }
                catch (Exception ex)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }

            // Callers get null, never an empty collection, when there is no trash.
            if (retVal.Count == 0)
                return null;

            return retVal;
        }
        public SsoCustomGroup this[string memberName]
        {
            get
            {
                this.CheckTimeStamp();
                this.OnAccess();
                SsoCustomGroup retVal = this.Name(memberName);
                if (retVal == null && this.Root().IndexerThrowsException)
                {
                    throw (new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName));
                }
                return retVal;
            }
        }
        public bool ContainsName(string name)
        {
            return !(Name(name) == null);
        }
        private SsoCustomGroup Name(string membername)
        {
            // A null name matches nothing. Otherwise both sides are upper-cased, so "Admins" finds
            // a group named "ADMINS", and the first match in enumeration order wins.
            if (membername == null)
                return null;
            SsoCustomGroup retVal = null;
            SsoCustomGroupsEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                retVal = enumerator.Current;
                if (retVal != null && retVal.Name != null && retVal.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return retVal;
                }
            }
            return null;
        }
        public SsoCustomGroup GetByIdentifier(string identifier, Guid SSOType)
        {
            if (identifier == null)
                return null;
            SsoCustomGroup retVal = null;
            SsoCustomGroupsEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                retVal = enumerator.Current;
                // Both conditions must hold: the identifier matches ignoring case, and SSOType is
                // the same Guid. Equal identifiers under different SSO types are therefore told
                // apart.
                if (retVal != null && retVal.Identifier != null && retVal.Identifier.ToUpper().Equals(identifier.ToUpper()) && retVal.SSOType == SSOType)
                {
                    return retVal;
                }
            }
            return null;
        }
        public bool ContainsIdentifier(string identifier, Guid SSOType)
        {
            return !(GetByIdentifier(identifier, SSOType) == null);
        }
        #endregion

        #region ForceAdd
        public override string ObjectType()
        {
            return "SsoCustomGroup";
        }
        internal override string IdentificationColumn()
        {
            return "ID";
        }
        internal override bool IsSsoMember()
        {
            return true;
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
            // The ID column must hold a Guid string, because new Guid throws on anything else.
            Guid guid = new Guid(dr[IdentificationColumn()].ToString());
            SsoCustomGroup mem = this.Root().Factory.CreateSsoCustomGroup(guid, this, this.IsReadOnly);
            // A group that is already valid or checked out is not refreshed, so the row does not
            // overwrite its in-memory values.
            if (mem != null && !mem.IsValid && !mem.IsCheckedout)
            {
                mem.Refresh(dr);
            }
            // A missing or unconvertible StampStatus column is swallowed here, which leaves the
            // group without status and post-initialization. A null group from the factory also
            // ends up here and is returned as null.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
                mem.InitStatus(status);
                mem.PostInitialize();
            }
            catch (Exception)
            { }

            return mem;
        }
        public SsoCustomGroup Add()
        {
            return Add(Guid.NewGuid());
        }
        public SsoCustomGroup Add(Guid id)
        {
            this.OnAccess();
            SsoCustomGroup retVal = null;
            // A read-only collection throws CollectionIsReadOnlyException. A null from the factory
            // returns null without adding anything.
            if (!this.IsReadOnly)
            {
                SsoCustomGroup mem = this.Root().Factory.CreateSsoCustomGroup(id, this, this.IsReadOnly);
                if (mem != null)
                {
                    // The group gets status New before PostInitialize runs and before it enters
                    // the collection.
                    mem.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    mem.PostInitialize();
                    this.AddMemberToCollection(mem);
                    retVal = mem;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }
            return retVal;
        }
        #endregion

        public class SsoCustomGroupsEnumerator
        {
            System.Collections.IEnumerator baseEnumerator;

            public SsoCustomGroupsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoCustomGroup Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Entries of m_diction are DictionaryEntry pairs, and the typed Current
                    // unwraps the value and casts it.
                    return (SsoCustomGroup)((System.Collections.DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }

    }
}
