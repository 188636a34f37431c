/*
 * Provides a typed collection of RegisterredApplication objects held in the base class's
 * dictionary, keyed by GUID. Members can be read by GUID, by position or by case-insensitive name,
 * and can be added new. Public accessors call CheckTimeStamp and OnAccess before reading the
 * dictionary. Rows from the data layer become members through CreateMember, which refreshes each
 * one and sets its status from the StampStatus column. RummageTrashcan builds a separate read-only
 * collection from the base's trash store, loading it on demand.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

using AlnoLix.Tools;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tree;
using AlnoLix.Tree.Query;

namespace AlnoLix.Tree
{
    public class RegisterredApplications : DataCollectionBase
    {
        #region constructor

        protected internal RegisterredApplications(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
        {
            
        }

        #endregion

        #region Public Interface

        /// <summary>
        /// Returns the member with the specified GUID.
        /// </summary>
        public RegisterredApplication this[System.Guid key]
        {
            get
            {
                // The time stamp check and OnAccess run before the dictionary is read, so the
                // contents are refreshed as the base decides.
                this.CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                // A missing key yields null unless the root is set to throw from indexers.
                if (obj == null && Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (RegisterredApplication)obj;
            }
        }

        /// <summary>
        /// Returns the member at the specified position within the collection.
        /// </summary>
        /// <remarks>
        /// Note that positions within collections can change at any time (in multi-user environments).
        /// However, this indexer is convenient for enumerating a collection without using foreach.
        /// </remarks>
        public RegisterredApplication this[int Index]
        {
            get
            {
                int pos = -1;
                RegisterredApplication mem = null;
                // Without an order list, the position follows dictionary enumeration order, and an
                // index outside the members returns null.
                if (m_orderlist == null)
                {
                    RegisterredApplications.RegisterredApplicationsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        pos++;
                        mem = enumerator.Current;
                        if (pos == Index)
                            return mem;
                    }
                }
                else
                {
                    // When the index lies past the list, members not yet listed are appended at
                    // the next free positions. Example: a list holding 0–2 over five members,
                    // asked for 4, gains positions 3 and 4, and position 4 is then looked up by
                    // GUID.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)entry.Value;
                            Guid ID = dob.Identification();
                            if (!m_orderlist.ContainsValue(ID))
                                m_orderlist.Add(m_orderlist.Count, dob.Identification());
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid guid = m_orderlist[Index];
                        return this[guid];
                    }
                }
                return null;
            }
        }

        public RegisterredApplicationsEnumerator GetEnumerator()
        {
            // Typed enumeration goes through the same time stamp check and access hook as the
            // indexers.
            this.CheckTimeStamp();
            this.OnAccess();
            return new RegisterredApplicationsEnumerator(base.GetEnumerator());
        }

        public RegisterredApplications RummageTrashcan()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            // The result is a separate read-only collection marked as trash, sharing this
            // collection's root and where clause.
            RegisterredApplications retcol = new RegisterredApplications(null, true);
            retcol.m_isTrash = true;
            retcol.Root(this.Root());
            retcol.m_WhereClause = m_WhereClause;
            // Entries already cached in the trash store are copied first; each one is keyed by its
            // own ID.
            foreach (object x in m_trashcan)
            {
                RegisterredApplication tmp = (RegisterredApplication)((DictionaryEntry)x).Value;
                if (tmp != null)
                    retcol.m_diction.Add(tmp.Identification(), tmp);
            }
            if (retcol.Count == 0)
            {
                try
                {
                    // Only when nothing was cached is the trash loaded from the data layer, and
                    // its members are stored back into this collection's trash store. A failed
                    // load is logged, not thrown.
                    retcol.Refresh(true);
                    foreach (DataObjectBase member in retcol)
                        m_trashcan[member.Identification()] = member;
                }
                catch (Exception e)
                {
                    Log.LOG.WriteError(e);
                }
            }
            // An empty trash gives null rather than an empty collection.
            if (retcol.Count == 0)
                return null;
            return retcol;
        }

        // since Name columns are not unique, the indexer is not unique...
        public RegisterredApplication this[string memberName]
        {
            get
            {
                this.CheckTimeStamp();
                OnAccess();
                RegisterredApplication memberByName = Name(memberName);
                if (memberByName == null && Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                return memberByName;
            }
        }
        public bool ContainsName(string name)
        {
            return !(Name(name) == null);
        }
        // member value
        private RegisterredApplication Name(string membername)
        {
            // Both names are upper-cased before comparing, so "App" matches "APP". The first match
            // in enumeration order wins, and members without a name are skipped.
            if (membername == null)
                return null;

            RegisterredApplication tmp = null;
            RegisterredApplications.RegisterredApplicationsEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                tmp = enumerator.Current;
                if (tmp != null && tmp.Name != null)
                    if (tmp.Name.ToUpper().Equals(membername.ToUpper()))
                        return tmp;
            }
            return null;
        }

        #endregion

        #region internal

        public override string ObjectType()
        {
            return "RegisterredApplication";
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
            // new Guid throws FormatException when the ID column does not hold a valid GUID.
            System.Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            RegisterredApplication retval = Root().Factory.CreateRegisterredApplication(ID, this, IsReadOnly);
            // A member that is already valid or checked out is not refreshed from the row, so its
            // current state is not overwritten.
            if ((retval != null) && !(retval.IsValid) && !(retval.IsCheckedout))
                retval.Refresh(dr);
            if (retval != null)
            {
                try
                {
                    // A missing or non-numeric StampStatus column is caught and ignored, and
                    // PostInitialize is then skipped for that member.
                    EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                    retval.InitStatus(status, false);
                    retval.PostInitialize();
                }
                catch (Exception e)
                {
                    e.ToString();
                }
            }
            return retval;
        }

        public RegisterredApplication Add()
        {
            return Add(Guid.NewGuid());
        }

        public RegisterredApplication Add(Guid id)
        {
            this.OnAccess();
            RegisterredApplication retval = null;
            // A read-only collection throws instead of adding.
            if (!IsReadOnly)
            {
                RegisterredApplication newObj = Root().Factory.CreateRegisterredApplication(id, this, IsReadOnly);
                if (newObj != null)
                {
                    // The member is marked new before PostInitialize and before it is added to the
                    // dictionary.
                    newObj.InitStatus(EObjectStatus.New, true);
                    newObj.PostInitialize();
                    AddMemberToCollection(newObj);
                    retval = newObj;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return retval;
        }
        #endregion

        #region Enumerator
        /// <summary>
        /// Wraps the dictionary enumerator so Current yields the stored member instead of a
        /// DictionaryEntry.
        /// </summary>
        public class RegisterredApplicationsEnumerator
        {
            public RegisterredApplicationsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public RegisterredApplication Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (RegisterredApplication)((DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
            private IEnumerator baseEnumerator;

        }
        #endregion
    }
}
