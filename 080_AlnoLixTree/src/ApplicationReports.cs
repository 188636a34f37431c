/*
 * Holds the ApplicationReport objects under an ApplicationBookingStore parent, on top of
 * DataCollectionBase's m_diction keyed by Guid. Lookups by Guid go straight to the dictionary.
 * Lookups by position either walk the enumerator or use m_orderlist, extending it with members not
 * yet listed. CreateMember turns a database row into a report through the root factory and applies
 * its stored status. Add creates a new report linked to the parent's ID. RummageTrashcan returns a
 * read-only trash collection built from cached deleted members or, failing that, from a refresh.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;

namespace AlnoLix.Tree
{
    public class ApplicationReports : DataCollectionBase
    {
        protected internal ApplicationReports(DataObjectBase Parent, bool ReadOnly) :
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// When the lookup yields null and the root's IndexerThrowsException is false, null is
        /// returned instead of an exception.
        /// </summary>
        public ApplicationReport this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                Object obj = m_diction[key];
                if ((obj == null) && (Root().IndexerThrowsException))
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return ((ApplicationReport)obj);
            }
        }

        public ApplicationReport this[int Index]
        {
            get
            {
                int counter = -1;
                ApplicationReport Obj = null;
                // Without an order list, positions follow enumeration order, and a negative or too
                // large Index falls through to null.
                if (m_orderlist == null)
                {
                    ApplicationReportsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        counter = counter + 1;
                        Obj = enumerator.Current;
                        if (counter == Index)
                        {
                            return Obj;
                        }
                    }
                }
                else
                {
                    // When Index lies past the known order, every member not yet listed is
                    // appended with the current count as its position, so positions stay
                    // consecutive. Example: with 0→A, 1→B and members A, B, C, Index 2 appends 2→C
                    // and returns C.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)de.Value;
                            Guid id = dob.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                m_orderlist.Add(m_orderlist.Count, dob.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        Guid key = m_orderlist[Index];
                        // Goes through the Guid indexer, so its checks and the
                        // IndexerThrowsException rule apply to the listed ID.
                        return (this[key]);
                    }
                }
                return null;
            }
        }

        public ApplicationReportsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ApplicationReportsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Builds a read-only collection with no parent, marked as trash and sharing this root and
        /// where clause. It first copies the members held in m_trashcan. If there are none, it
        /// refreshes the new collection and stores what it found in m_trashcan for later calls. A
        /// failed refresh is logged, not thrown. An empty result gives null, not an empty
        /// collection.
        /// </summary>
        public ApplicationReports RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            ApplicationReports objects = new ApplicationReports(null, true);
            objects.m_isTrash = true;
            objects.Root(Root());
            objects.m_WhereClause = m_WhereClause;
            ApplicationReport Obj;
            foreach (object a in m_trashcan)
            {
                Obj = (ApplicationReport)((DictionaryEntry)a).Value;
                if (Obj != null)
                {
                    objects.m_diction.Add(Obj.Identification(), Obj);
                }
            }
            if (objects.Count == 0)
            {
                try
                {
                    objects.Refresh(true);
                    foreach (DataObjectBase member in objects)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception ex)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            if (objects.Count == 0)
            {
                return null;
            }
            else
            {
                return objects;
            }
        }

        public override string ObjectType() { return "ApplicationReport"; }
        internal override string IdentificationColumn() { return "ID"; }
        internal override bool IsSsoMember() { return false; }
        internal override bool MultipleParentType() { return true; }
        internal override bool CheckoutEnabled() { return true; }

        /// <summary>
        /// Null for a collection built without a parent, such as the one RummageTrashcan returns.
        /// </summary>
        internal ApplicationBookingStore Parent
        {
            get
            {
                return ((ApplicationBookingStore)(m_Parent));
            }
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold Guid text, or the Guid constructor throws.
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            ApplicationReport Obj = Root().Factory.CreateApplicationReport(ID, this, IsReadOnly);
            if (Obj != null)
            {
                // A member that is already valid or checked out keeps its current values instead
                // of taking the row's.
                if (!Obj.IsValid && !Obj.IsCheckedout)
                {
                    Obj.Refresh(dr);
                }
            }
            // Any failure here, including a missing StampStatus column or a null Obj, is
            // swallowed. The member is then returned without its stored status and without
            // PostInitialize.
            try
            {
                EObjectStatus stamp = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
                Obj.InitStatus(stamp, false);
                Obj.PostInitialize();
            }
            catch (Exception ex)
            {
            }
            return Obj;
        }

        public ApplicationReport Add()
        {
            // Creates the member under a fresh random Guid.
            return Add(Guid.NewGuid());
        }

        public ApplicationReport Add(Guid id)
        {
            OnAccess();
            ApplicationReport Obj = null;
            // A read-only collection throws. Otherwise the new member is marked New, linked to the
            // parent's ID and post-initialized, and only then added. A null from the factory is
            // returned as null with nothing added.
            if (!IsReadOnly)
            {
                Obj = Root().Factory.CreateApplicationReport(id, this, IsReadOnly);
                if (Obj != null)
                {
                    Obj.InitStatus(EObjectStatus.New, true);
                    Obj.IDApplicationBookingStore = m_Parent.Identification();
                    Obj.PostInitialize();
                    AddMemberToCollection(Obj);
                } 
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return Obj;
        }

        /// <summary>
        /// Casts each DictionaryEntry's Value to ApplicationReport. A foreach over the collection
        /// uses this enumerator through GetEnumerator.
        /// </summary>
        public class ApplicationReportsEnumerator
        {
            private IEnumerator baseEnumerator;

            public ApplicationReportsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ApplicationReport Current
            {
                get
                {
                    DictionaryEntry cu = (DictionaryEntry)baseEnumerator.Current;
                    return (ApplicationReport)cu.Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
