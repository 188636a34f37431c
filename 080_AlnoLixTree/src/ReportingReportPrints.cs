/*
 * Holds the ReportingReportPrint members belonging to either a ReportingFolderPrint or a
 * ReportingReport, keyed by Guid in the base dictionary. CreateMember builds members from database
 * rows. Add creates a new print and links it to whichever of the two parent types owns the
 * collection. Lookups by Guid or by position and the typed enumerator all call CheckTimeStamp and
 * OnAccess first. RummageTrashcan collects former members into a separate read-only collection.
 */
using System;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
    public class ReportingReportPrints : DataCollectionBase
    {
        /// <summary>
        /// Konstruktur.
        /// 
        /// Wird vom Framework aufgerufen. (Callback)
        /// </summary>
        protected internal ReportingReportPrints(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Access the collection by providing the key of the object
        /// </summary>
        public ReportingReportPrint this[System.Guid key]{
            get 
            {
                CheckTimeStamp();
                OnAccess();
                // The base checks run before the lookup. An unknown key gives null unless the root
                // asks for an exception on missing members.
                object o = m_diction[key];

                if (o == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ReportingReportPrint)o;  
            }
        }

        /// <summary>
        /// Greift auf die Collection mittels dem Index (int) zu.
        /// Nicht zu empfehlen, da die Sortierung des Dictionary, somit der Collection ständig wechselt
        /// </summary>
        public ReportingReportPrint this[int Index]
        {
            get
            {
                int c=-1;
                
                //falls die Orderlist von GetMembers nicht gefüllt wurde, zb wenn ein Query verwendet wird
                if (m_orderlist == null)
                {
                    // Without an order list, positions follow the enumeration order. The counter
                    // starts at -1 so the first member is position 0, and any Index outside the
                    // range ends in null.
                    foreach (ReportingReportPrint obj in this)
                    {
                        c++;
                        if (c==Index){
                            return obj;
                        }
                    }
                }
                else
                {
                    // Members not yet in the order list are appended with consecutive keys
                    // starting at its current count. Example: an order list of 2 ids, 3 members
                    // and Index 2; the third member's id gets key 2 and is returned.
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
                        // The Guid indexer resolves the id, so the missing-member rule applies to
                        // positional access too.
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
        public ReportingReportPrintsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // Wraps the base enumerator so that foreach yields typed ReportingReportPrint values
            // taken from the DictionaryEntry items.
            return new ReportingReportPrintsEnumerator(base.GetEnumerator());
        }
        
        #region TrashCan
        /// <summary>
        /// Helper -> wird von Mistreenavigator benötigt um eine Collection mit den ehemaligen Mitgliedern zu erhalten.
        /// </summary>
        public ReportingReportPrints RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess(); 
            // The trash collection has no parent, is read-only and marked as trash, and takes this
            // collection's root and where clause.
            ReportingReportPrints rcol = new ReportingReportPrints(null, true);
            rcol.m_isTrash = true;
            rcol.Root(this.Root());

            rcol.m_WhereClause = m_WhereClause; 
            foreach (Object o in m_trashcan)
            {
                ReportingReportPrint dob = (ReportingReportPrint)((DictionaryEntry)o).Value;
                if (dob != null)
                {
                    rcol.m_diction.Add(dob.Identification(), dob);
                }
            }
            // With an empty trashcan, the trash collection reloads itself, and each member found
            // is stored in this collection's trashcan by id. Exceptions are logged and not
            // rethrown. If the result is still empty, the method returns null.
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
            if (rcol.Count == 0)
            {
                return null;
            }
            return rcol;
        }
        #endregion Trashcan


        public override string ObjectType()
        {
            return "ReportingReportPrint";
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

        /// <summary>
        /// Returns the Parent of this collection, either ReportingFolderPrint or ReportingReport
        /// </summary>
        internal DataObjectBase Parent
        {
            get{return m_Parent;}
        }

        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // An ID column that does not hold a Guid makes the Guid constructor throw, and that
            // call is outside the try block.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ReportingReportPrint oReportingReportPrint = this.Root().Factory.CreateReportingReportPrint(id, this, IsReadOnly);

            // Valid or checked-out members keep their present values; only the others are
            // refreshed from the row.
            if (oReportingReportPrint != null && !oReportingReportPrint.IsValid && !oReportingReportPrint.IsCheckedout)
            {
                oReportingReportPrint.Refresh(dr);
            }

            // The status comes from the integer StampStatus column. Any exception here is
            // swallowed, and the member is then returned without status and PostInitialize.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus eStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                oReportingReportPrint.InitStatus(eStatus, false);
                oReportingReportPrint.PostInitialize();
            }
            catch (Exception) { }

            return oReportingReportPrint;
        }

        /// <summary>
        /// Add a new object to the collection
        /// </summary>
        public ReportingReportPrint Add()
        {
            return Add(System.Guid.NewGuid());
        }
      
        /// <summary>
        /// add a new object to the collection
        /// </summary>
        /// <param name="id">id for the new object</param>
        /// <returns>the new object (null if it could not be created)</returns>
        public ReportingReportPrint Add(Guid id)
        {
            OnAccess();
            ReportingReportPrint m_ = null;
            // A read-only collection throws CollectionIsReadOnlyException. If the factory returns
            // null, null is returned without adding anything.
            if (!IsReadOnly){
                m_ = Root().Factory.CreateReportingReportPrint(id, this, IsReadOnly);
                if (m_ != null)
                {
                    m_.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

                    // Both parent types are tested, so the link matches whichever one owns the
                    // collection. The assignment goes through the public setters, so the
                    // ReportingReport setter can throw, and the member is then not added.
                    if (m_Parent is ReportingFolderPrint)
                    {
                        m_.ReportingFolderPrint = (ReportingFolderPrint)m_Parent;
                    }
                    if (m_Parent is ReportingReport)
                    {
                        m_.ReportingReport = (ReportingReport)m_Parent;
                    }
                    
                    // PostInitialize runs after the status and parent link are set and before the
                    // member enters the collection.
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
        /// MoveNext and Reset pass through to the base enumerator; Current casts the entry's Value
        /// to ReportingReportPrint.
        /// </summary>
        public class ReportingReportPrintsEnumerator
        {
            private IEnumerator baseEnumerator;

            public ReportingReportPrintsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ReportingReportPrint Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    DictionaryEntry de = (DictionaryEntry)current;
                    object member = de.Value;
                    return (ReportingReportPrint)member;

                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
                
        }

    }
}
