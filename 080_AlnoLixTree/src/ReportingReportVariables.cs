/*
 * Holds the ReportingReportVariable members of a ReportingReport, keyed by Guid. Besides access by
 * Guid, by position and through the enumerator, it offers lookup by name. Name walks the typed
 * enumerator and compares upper-cased names, and both the string indexer and ContainsName build on
 * it. CreateMember turns database rows into members. Add creates a new variable, stores the parent
 * report's id in it and then adds it. RummageTrashcan gathers former members into a read-only
 * collection.
 */
using System;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
    public class ReportingReportVariables : DataCollectionBase
    {
        /// <summary>
        /// Konstruktur.
        /// 
        /// Wird vom Framework aufgerufen. (Callback)
        /// </summary>
        protected internal ReportingReportVariables(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Access the collection by providing the key of the object
        /// </summary>
        public ReportingReportVariable this[System.Guid key]{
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
                return (ReportingReportVariable)o;  
            }
        }

        /// <summary>
        /// Greift auf die Collection mittels dem Index (int) zu.
        /// Nicht zu empfehlen, da die Sortierung des Dictionary, somit der Collection ständig wechselt
        /// </summary>
        public ReportingReportVariable this[int Index]
        {
            get
            {
                int c=-1;
                
                //falls die Orderlist von GetMembers nicht gefüllt wurde, zb wenn ein Query verwendet wird
                if (m_orderlist == null)
                {
                    // Without an order list, positions follow the enumeration order. The counter
                    // starts at -1 so the first member is position 0, and an Index outside the
                    // range ends in null.
                    foreach (ReportingReportVariable obj in this)
                    {
                        c++;
                        if (c==Index){
                            return obj;
                        }
                    }
                }
                else
                {
                    // Unlisted members are appended under consecutive keys starting at the list's
                    // count. Example: 4 listed ids, 4 members and Index 4; nothing new is
                    // appended, Index is not below Count, and null is returned.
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
                        Guid id = m_orderlist[Index];
                        // The Guid indexer resolves the id, so the missing-member rule applies
                        // here too.
                        return this[id];
                    }
                }
        
                return null;
            }
        }

        /// <summary>
        /// GetIterator Handling
        /// </summary>
        public ReportingReportVariablesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // The typed wrapper lets foreach yield ReportingReportVariable values; Name depends on
            // this.
            return new ReportingReportVariablesEnumerator(base.GetEnumerator());
        }
        
        #region TrashCan
        /// <summary>
        /// Helper -> wird von Mistreenavigator benötigt um eine Collection mit den ehemaligen Mitgliedern zu erhalten.
        /// </summary>
        public ReportingReportVariables RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess(); 
            // The trash collection has no parent, is read-only and marked as trash, and shares
            // this collection's root and where clause.
            ReportingReportVariables rcol = new ReportingReportVariables(null, true);
            rcol.m_isTrash = true;
            rcol.Root(this.Root());

            rcol.m_WhereClause = m_WhereClause; 
            foreach (Object o in m_trashcan)
            {
                ReportingReportVariable dob = (ReportingReportVariable)((DictionaryEntry)o).Value;
                if (dob != null)
                {
                    rcol.m_diction.Add(dob.Identification(), dob);
                }
            }
            // An empty trashcan triggers a reload of the trash collection, and each loaded member
            // is recorded in this collection's trashcan by id. Exceptions are logged and not
            // rethrown, and an empty result returns null.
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

        #region Additional Features
        public ReportingReportVariable this[string memberName] 
        {
	        get 
	        {  
                CheckTimeStamp();
                OnAccess();
                // The name lookup ignores case through upper-casing. For a name that is not found,
                // the result is null or, when the root is set to throw,
                // MemberDoesNotExistOrIsNotAccessibleException carrying the name.
                ReportingReportVariable o = Name(memberName); 
                if (o == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return o;
            }
        }

        /// <summary>
        /// This function checks whether there is an object in the collection with the specified name
        /// </summary>
        public bool ContainsName(string name)
        {
            // A null name gives false, since Name returns null for it.
            return (Name(name) == null) ? false : true;
        }

        private ReportingReportVariable Name(string membername)
        {
            if (membername == null){
                return null;
            }

            ReportingReportVariable obj =null;
            // Enumerating this calls CheckTimeStamp and OnAccess again through GetEnumerator. The
            // first member whose Name matches after ToUpper on both sides wins, and members with a
            // null Name are skipped. Example: 'Year' matches a variable named 'YEAR'.
            foreach (ReportingReportVariable item in this)
            {
                obj = item; 
                if (obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper())){
                    return obj;
                }
            }
            
            return null;
        }

        public override string ObjectType()
        {
            return "ReportingReportVariable";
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

        internal ReportingReport Parent
        {
            // The cast assumes the parent is a ReportingReport. Another parent type makes it throw
            // an InvalidCastException, and a null parent gives null.
            get{return (ReportingReport)m_Parent;}
        }

        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // An ID column that does not hold a Guid makes the constructor throw outside the try
            // block.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ReportingReportVariable oReportingReportVariable = this.Root().Factory.CreateReportingReportVariable(id, this, IsReadOnly);

            // Valid or checked-out members keep their present values; only the others are
            // refreshed from the row.
            if (oReportingReportVariable != null && !oReportingReportVariable.IsValid && !oReportingReportVariable.IsCheckedout)
            {
                oReportingReportVariable.Refresh(dr);
            }

            // The status comes from the integer StampStatus column. Any exception here is
            // swallowed, and the member is then returned without status and PostInitialize.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus eStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                oReportingReportVariable.InitStatus(eStatus, false);
                oReportingReportVariable.PostInitialize();
            }
            catch (Exception) { }

            return oReportingReportVariable;
        }

        /// <summary>
        /// Add a new object to the collection
        /// </summary>
        public ReportingReportVariable Add()
        {
            return Add(System.Guid.NewGuid());
        }
      
        /// <summary>
        /// add a new object to the collection
        /// </summary>
        /// <param name="id">id for the new object</param>
        /// <returns>the new object (null if it could not be created)</returns>
        public ReportingReportVariable Add(Guid id)
        {
            OnAccess();
            ReportingReportVariable m_ = null;
            // A read-only collection, such as the one RummageTrashcan builds, throws before
            // anything is created. If the factory returns null, null is returned and nothing is
            // added.
            if (!IsReadOnly){
                m_ = Root().Factory.CreateReportingReportVariable(id, this, IsReadOnly);
                if (m_ != null)
                {
                    m_.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

                    // The new variable receives the parent report's id rather than an object
                    // reference, so the collection needs a parent; without one,
                    // m_Parent.Identification() throws a NullReferenceException.
                    m_.IDReportingReport = m_Parent.Identification();
                    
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
        /// MoveNext and Reset pass through to the base enumerator; Current casts the
        /// DictionaryEntry's Value to ReportingReportVariable.
        /// </summary>
        public class ReportingReportVariablesEnumerator
        {
            private IEnumerator baseEnumerator;

            public ReportingReportVariablesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ReportingReportVariable Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    DictionaryEntry de = (DictionaryEntry)current;
                    object member = de.Value;
                    return (ReportingReportVariable)member;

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
