/*
 * Holds the ReportingPreferredRole members of one parent in the base dictionary, keyed by Guid. It
 * hands them out by Guid, by position or through a typed enumerator. Members arrive in two ways:
 * CreateMember builds one from a database row, refreshes it and applies the row's StampStatus,
 * while Add builds a new one with New status and links it to a Reporting parent. Each read path
 * calls CheckTimeStamp and OnAccess on the base class before m_diction is read. RummageTrashcan
 * builds a separate read-only collection from m_trashcan so that former members can be browsed.
 */
using System;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
    public class ReportingPreferredRoles : DataCollectionBase
    {
        /// <summary>
        /// Konstruktur.
        /// 
        /// Wird vom Framework aufgerufen. (Callback)
        /// </summary>
        protected internal ReportingPreferredRoles(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Access the collection by providing the key of the object
        /// </summary>
        public ReportingPreferredRole this[System.Guid key]{
            get 
            {
                // Both base calls run before m_diction is read. The int indexer ends with a call
                // to this indexer, so it also passes through these calls.
                CheckTimeStamp();
                OnAccess();
                object o = m_diction[key];

                // A missing key yields null. If the root is set to throw instead, the
                // MemberDoesNotExistOrIsNotAccessibleException carries the type name from
                // ObjectType and the requested key.
                if (o == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ReportingPreferredRole)o;  
            }
        }

        /// <summary>
        /// Greift auf die Collection mittels dem Index (int) zu.
        /// Nicht zu empfehlen, da die Sortierung des Dictionary, somit der Collection ständig wechselt
        /// </summary>
        public ReportingPreferredRole this[int Index]
        {
            get
            {
                int c=-1;
                
                //falls die Orderlist von GetMembers nicht gefüllt wurde, zb wenn ein Query verwendet wird
                if (m_orderlist == null)
                {
                    // Without an order list, a position is the member's place in the enumeration
                    // order of the base collection. Because c starts at -1, the first member is
                    // position 0. An Index past the end or below zero never matches and falls
                    // through to null.
                    foreach (ReportingPreferredRole obj in this)
                    {
                        c++;
                        if (c==Index){
                            return obj;
                        }
                    }
                }
                else
                {
                    // When Index lies beyond the order list, each dictionary member whose id is
                    // not yet listed is appended under key m_orderlist.Count, which keeps the keys
                    // contiguous. Example: 3 listed ids, 5 members and Index 4; the two unlisted
                    // ids get keys 3 and 4, and key 4 is then resolved.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)de.Value;
                            Guid guid = dob.Identification();
                            if (!m_orderlist.ContainsValue(guid))
                            {
                                m_orderlist.Add(m_orderlist.Count, dob.Identification());
                            }
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        // The position is turned into a Guid and resolved through the Guid
                        // indexer, so the missing-member exception rule applies here as well.
                        Guid id = m_orderlist[Index];
                        return this[id];
                    }
                }
        
                return null;
            }
        }

        /// <summary>
        /// GetIterator Handling
        /// </summary>
        public ReportingPreferredRolesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // The base enumerator yields DictionaryEntry items. The wrapper casts each Value to
            // ReportingPreferredRole so that foreach can use the typed member.
            return new ReportingPreferredRolesEnumerator(base.GetEnumerator());
        }
        
        #region TrashCan
        /// <summary>
        /// Helper -> wird von Mistreenavigator benötigt um eine Collection mit den ehemaligen Mitgliedern zu erhalten.
        /// </summary>
        public ReportingPreferredRoles RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess(); 
            // The trash collection is created read-only and without a parent, is marked as trash,
            // and takes this collection's root and where clause.
            ReportingPreferredRoles rcol = new ReportingPreferredRoles(null, true);
            rcol.m_isTrash = true;
            rcol.Root(this.Root());

            rcol.m_WhereClause = m_WhereClause; 
            // Each trashcan entry is a DictionaryEntry whose Value is a former member. Null values
            // are skipped, and the rest are keyed by their identification.
            foreach (Object o in m_trashcan)
            {
                ReportingPreferredRole dob = (ReportingPreferredRole)((DictionaryEntry)o).Value;
                if (dob != null)
                {
                    rcol.m_diction.Add(dob.Identification(), dob);
                }
            }
            // If the trashcan held nothing, the trash collection reloads itself, and each member
            // it loads is recorded in this collection's trashcan by id, so the next call finds it
            // there. Any exception from the reload is logged and not rethrown.
            if (rcol.Count == 0) //all items are in the trashcan
            {
                try
                {
                    rcol.Refresh(true);
                    foreach (DataObjectBase dob in rcol)
                    {
                        m_trashcan[dob.Identification()] = dob;
                    }
                }
                catch (Exception e)
                {
                    Log.LOG.WriteError(e);
                }
            }
            // An empty trash gives null rather than an empty collection, so callers must check for
            // null.
            if (rcol.Count == 0)
            {
                return null;
            }
            return rcol;
        }
        #endregion Trashcan

        #region Additional Features

        public override string ObjectType()
        {
            // This string, which differs from the class name, names the type in the read-only and
            // missing-member exceptions thrown by this collection.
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

        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // new Guid(string) throws a FormatException when the ID column does not hold a Guid,
            // and that call is outside the try block below.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ReportingPreferredRole oReportingPreferredRole = this.Root().Factory.CreateReportingPreferredRole(id, this, IsReadOnly);

            // A member that is already valid or checked out is not refreshed from the row, so its
            // current field values stay as they are.
            if (oReportingPreferredRole != null && !oReportingPreferredRole.IsValid && !oReportingPreferredRole.IsCheckedout)
            {
                oReportingPreferredRole.Refresh(dr);
            }

            // StampStatus is read as an integer and cast to EObjectStatus. Any exception in this
            // block, such as a missing column or a null member from the factory, is swallowed, and
            // the member is then returned without status or PostInitialize.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus eStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                oReportingPreferredRole.InitStatus(eStatus, false);
                oReportingPreferredRole.PostInitialize();
            }
            catch (Exception) { }

            return oReportingPreferredRole;
        }

        /// <summary>
        /// Add a new object to the collection
        /// </summary>
        public ReportingPreferredRole Add()
        {
            return Add(System.Guid.NewGuid());
        }
      
        /// <summary>
        /// add a new object to the collection
        /// </summary>
        /// <param name="id">id for the new object</param>
        /// <returns>the new object (null if it could not be created)</returns>
        public ReportingPreferredRole Add(Guid id)
        {
            OnAccess();
            ReportingPreferredRole m_ = null;
            // A read-only collection throws instead of creating anything. If the factory returns
            // null, null is returned and nothing is added.
            if (!IsReadOnly){
                m_ = Root().Factory.CreateReportingPreferredRole(id, this, IsReadOnly);
                if (m_ != null)
                {
                    m_.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

                    // The parent link is set only when the collection belongs to a Reporting.
                    // Under any other parent, the new member gets no Reporting reference.
                    if (m_Parent is Reporting)
                    {
                        m_.Reporting = (Reporting)m_Parent;
                    }
                    
                    // PostInitialize runs after the status and parent link are set and before
                    // AddMemberToCollection makes the member part of the collection.
                    m_.PostInitialize();

                    AddMemberToCollection(m_);

                }
            }
            else{
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }
            return m_;
        }
        
        /// <summary>
        /// A typed wrapper around the base dictionary enumerator. MoveNext and Reset pass straight
        /// through, and Current unpacks the DictionaryEntry.
        /// </summary>
        public class ReportingPreferredRolesEnumerator
        {
            private IEnumerator baseEnumerator;

            public ReportingPreferredRolesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ReportingPreferredRole Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    DictionaryEntry de = (DictionaryEntry)current;
                    object member = de.Value;
                    return (ReportingPreferredRole)member;

                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
                
        }

        #endregion C# Features

    }
}
