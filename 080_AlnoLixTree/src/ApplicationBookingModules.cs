using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Transaction;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Represents an <see cref="AppClass"/> collection class for a list of <see cref="ApplicationBookingModule"/> objects. (Class auto generated).
    /// Each element represents an <see cref="AppClass"/> AppClass.
    /// </summary>
    public class ApplicationBookingModules : DataCollectionBase
    {
        /// <summary>
        /// Creates a new instance of type ApplicationBookingModules. 
        /// For internal use only! Use GetCollection() methods of AppClass ApplicationBookingModule. 
        /// </summary>
        protected internal ApplicationBookingModules(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        /// <summary>
        /// Returns the AppClass <see cref="ApplicationBookingModule"/> object with the specified key (ID). If none exists è null is returned.
        /// </summary>
        public ApplicationBookingModule this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                // A missing key gives null unless Root.IndexerThrowsException is set.
                ApplicationBookingModule obj = (ApplicationBookingModule)m_diction[key];
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return obj;
            }
        }
        /// <summary>
        /// Returns the AppClass <see cref="ApplicationBookingModule"/> object for a given probable index e.g. 'Item(0)' for this col. 
        /// </summary>
        public ApplicationBookingModule this[int Index]
        {
            get
            {
                int idx = -1;

                // With no order list, the position follows dictionary enumeration order, which may
                // not be insertion order.
                if (m_orderlist == null)
                {
                    ApplicationBookingModulesEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        idx++;
                        ApplicationBookingModule dataObjectBase = enumerator.Current;
                        if (idx == Index)
                        {
                            return dataObjectBase;
                        }
                    }
                }
                else
                {
                    // An index past the order list first appends any members not yet listed. New
                    // members then get positions after the existing ones.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)entry.Value;
                            Guid id = member.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        Guid key = m_orderlist[Index];
                        return this[key];
                    }
                }
                // An index out of range, or a negative one, returns null rather than throwing.
                return null;
            }
        }
        public ApplicationBookingModulesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ApplicationBookingModulesEnumerator(base.GetEnumerator());
        }
        /// <summary>
        /// This method is used to check the 'trashcan' for any objects that are marked as deleted and so not part of
        /// this collection. It will return a collection be referring to the same DataObject-instances as in this
        /// collection. So if there are changes in any objects of this collection the reference is also found in the
        /// collection that will be returned by this method. If this collection was initialized with a where clause
        /// the where clause will be considered when getting the 'trashcan' content for this presumebly filtered 
        /// collection.
        /// </summary>
        public ApplicationBookingModules RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            //New collection
            ApplicationBookingModules col = new ApplicationBookingModules(null, true);
            //Mark it as origin trashcan
            col.m_isTrash = true;
            col.Root(Root());
            col.m_WhereClause = m_WhereClause;
            //First add what is already in the trashcan
            foreach (DictionaryEntry entry in m_trashcan)
            {
                ApplicationBookingModule member = (ApplicationBookingModule)entry.Value;
                if (member != null)
                {
                    col.m_diction.Add(member.Identification(), member);
                }
            }
            //If still empty then this is probably a first call for rummage ...
            if (col.Count == 0)
            {
                //Force loading a collection from db
                try
                {
                    col.Refresh(true);
                    //Store every element in this trashcan (for next roundtrip)
                    foreach (ApplicationBookingModule member in col)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception ex)
                {
                    //No problem as long there are no errors ...
                    Tools.Log.LOG.WriteError(ex);
                }
            }
            //Return null if no element found
            if (col.Count == 0)
            {
                return null;
            }
            //Return collection
            return col;
        }
        /// <summary>
        /// Gets the AppClass <see cref="ApplicationBookingModule"/> object with the specified String member (Name). If not existing è null)
        /// </summary>
        public ApplicationBookingModule this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                ApplicationBookingModule member = Name(memberName);
                if (member == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return member;
            }
        }
        // Check for existing Name
        public bool ContainsName(string name)
        {
            return (Name(name) != null);
        }
        private ApplicationBookingModule Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }
            ApplicationBookingModule m_member = null;
            ApplicationBookingModulesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                m_member = enumerator.Current;
                if (m_member != null)
                {
                    if (m_member.Name != null)
                    {
                        // Names are compared without regard to case by upper-casing both sides.
                        // The first match in enumeration order wins.
                        if (m_member.Name.ToUpper().Equals(membername.ToUpper()))
                        {
                            return m_member;
                        }
                    }
                }
            }
            return null;
        }
        public override string ObjectType()
        {
            return "ApplicationBookingModule";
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
        internal Project Parent
        {
            get
            {
                return (Project)m_Parent;
            }
        }
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold text that new Guid can parse. Otherwise this throws before
            // any object is created.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ApplicationBookingModule obj = Root().Factory.CreateApplicationBookingModule(id, this, IsReadOnly);
            // The factory may return an instance that is already cached. Only one that is invalid
            // and not checked out is refreshed from the row.
            if (obj != null && !obj.IsValid && !obj.IsCheckedout)
            {
                obj.Refresh(dr);
            }
            // A missing or bad StampStatus column is swallowed, which also skips PostInitialize
            // for that member.
            try
            {
                //Statusinformation
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(status, false);
                obj.PostInitialize();
            }
            catch (System.Exception)
            {
            }
            return (obj);
        }
        public ApplicationBookingModule Add()
        {
            return Add(Guid.NewGuid());
        }
        public ApplicationBookingModule Add(System.Guid id)
        {
            OnAccess();
            ApplicationBookingModule result = null;
            if (!IsReadOnly)
            {
                ApplicationBookingModule obj = Root().Factory.CreateApplicationBookingModule(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus(EObjectStatus.New, true);
                    // The project ID must be set before PostInitialize and before the object is
                    // added, so the new member already has its parent key.
                    obj.IDProject = m_Parent.Identification();
                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                    result = obj;
                }
            }
            else
            {
                // A read-only collection throws instead of returning null.
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return result;
        }

        public class ApplicationBookingModulesEnumerator
        {
            private IEnumerator baseEnumerator;
            public ApplicationBookingModulesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ApplicationBookingModule Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (ApplicationBookingModule)((DictionaryEntry)current).Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
