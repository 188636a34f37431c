/*
 * Collection of SsoManualGroupPropertyValue objects owned by one SsoManualGroup, built on
 * DataCollectionBase with the members in m_diction keyed by Guid. Member access runs
 * CheckTimeStamp and OnAccess before reading. CreateMember turns rows into members through the
 * root's factory, and Add creates a New member that is already linked to the owning group through
 * IDCombAuthObj. RummageTrashcan hands back removed values as a separate read-only collection, or
 * null when there are none.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Data;
using AlnoLix.Tools.SSO;

namespace AlnoLix.Tree
{
    public class SsoManualGroupPropertyValues : DataCollectionBase
    {
        protected internal SsoManualGroupPropertyValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

        #region Public Properties(all properties must be done in agro-mode)

        public SsoManualGroupPropertyValue this[Guid key]
        {
            get
            {
                this.CheckTimeStamp();
                this.OnAccess();
                object retVal = this.m_diction[key];
                // A missing key yields null unless the root's IndexerThrowsException is set; in
                // that case it throws with the object type and the key.
                if (retVal == null && this.Root().IndexerThrowsException)
                {
                    throw (new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key));
                }
                return (SsoManualGroupPropertyValue)retVal;
            }
        }
        public SsoManualGroupPropertyValue this[int Index]
        {
            get
            {
                int curIndex = -1;
                SsoManualGroupPropertyValue curObj = null;
                if (this.m_orderlist == null)
                {
                    SsoManualGroupPropertyValuesEnumerator enumerator = this.GetEnumerator();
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
                    // A position past the order list first pulls in every member missing from it,
                    // appended in enumeration order. Example: with 2 listed IDs and 4 members,
                    // Index 3 adds the other two at positions 2 and 3 and returns the member at
                    // position 3 through the Guid indexer.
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
                        return this[guid];
                    }
                }
                return null;
            }
        }
        public new SsoManualGroupPropertyValuesEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new SsoManualGroupPropertyValuesEnumerator(base.GetEnumerator());
        }
        public SsoManualGroupPropertyValues RummageTrashcan()
        {
            this.CheckTimeStamp();
            this.OnAccess();

            // The trash view has no parent, is read-only and marked as trash, and reuses this
            // collection's root and where clause.
            SsoManualGroupPropertyValues retVal = new SsoManualGroupPropertyValues(null, true);
            retVal.m_isTrash = true;
            retVal.Root(this.Root());
            retVal.m_WhereClause = this.m_WhereClause;
            foreach (object XObj in this.m_trashcan)
            {
                SsoManualGroupPropertyValue obj = (SsoManualGroupPropertyValue)((System.Collections.DictionaryEntry)XObj).Value;
                if (obj != null)
                    retVal.m_diction.Add(obj.Identification(), obj);
            }
            // With an empty cache, Refresh(true) loads the trash, and each member found is stored
            // in m_trashcan by ID for later calls. Errors are logged, not thrown.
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

            // When there is no trash the method returns null rather than an empty collection.
            if (retVal.Count == 0)
                return null;

            return retVal;
        }
        #endregion

        #region ForceAdd
        public override string ObjectType()
        {
            // The reported type name, SsoPropertyValue, differs from the class name, and
            // exceptions raised by this collection carry it.
            return "SsoPropertyValue";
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

        internal new SsoManualGroup Parent
        {
            // The owner is m_Parent cast to SsoManualGroup; the trash view, built without a
            // parent, gives null here.
            get { return (SsoManualGroup)this.m_Parent; }
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid guid = new Guid(dr[IdentificationColumn()].ToString());
            SsoManualGroupPropertyValue mem = this.Root().Factory.CreateSsoManualGroupPropertyValue(guid, this, this.IsReadOnly);
            // Values that are already valid or checked out keep their in-memory state and are not
            // refreshed from the row.
            if (mem != null && !mem.IsValid && !mem.IsCheckedout)
            {
                mem.Refresh(dr);
            }
            // Any failure while reading StampStatus, including the one from a null member returned
            // by the factory, is swallowed, and the member is returned as it stands.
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
        public SsoManualGroupPropertyValue Add()
        {
            return Add(Guid.NewGuid());
        }
        public SsoManualGroupPropertyValue Add(Guid id)
        {
            this.OnAccess();
            SsoManualGroupPropertyValue retVal = null;
            // The read-only check comes first, so the parentless trash view throws
            // CollectionIsReadOnlyException before m_Parent is used.
            if (!this.IsReadOnly)
            {
                SsoManualGroupPropertyValue mem = this.Root().Factory.CreateSsoManualGroupPropertyValue(id, this, this.IsReadOnly);
                if (mem != null)
                {
                    mem.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    // Setting IDCombAuthObj to the owning group's ID fills the column that
                    // SsoManualGroup filters this collection on.
                    mem.IDCombAuthObj = this.m_Parent.Identification();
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

        public class SsoManualGroupPropertyValuesEnumerator
        {
            System.Collections.IEnumerator baseEnumerator;

            public SsoManualGroupPropertyValuesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoManualGroupPropertyValue Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Each base entry is a DictionaryEntry, and Current returns its Value cast to
                    // the member type.
                    return (SsoManualGroupPropertyValue)((System.Collections.DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }

    }
}
