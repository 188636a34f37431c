/*
 * Keyed collection of ModelRoleSetting objects built on DataCollectionBase. It offers a Guid
 * indexer and a positional indexer, a typed enumerator, creation of members from rows through the
 * root factory, creation of new members, and a trash view. Reads go through CheckTimeStamp and
 * OnAccess first. Every new member takes its IDRole from the parent object's identification, so
 * Add needs a parent to be set.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using System;
    using System.Collections;
    using System.Data;

    /// <summary>(automatically generated code please edit sourcecode on your own risk)</summary>
    public class ModelRoleSettings: DataCollectionBase
    {
        protected internal ModelRoleSettings(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly) {}

        /// <summary>
        /// A missing key returns null. It throws MemberDoesNotExistOrIsNotAccessibleException
        /// instead when the root's IndexerThrowsException is on.
        /// </summary>
        public ModelRoleSetting this[System.Guid key]
        {
            get
            {
                this.CheckTimeStamp();
                this.OnAccess();
                object result = m_diction[key];
                if ((result == null) && Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                return (ModelRoleSetting) result;
            }
        }

        /// <summary>
        /// Without an order list, the Index-th member in enumeration order is returned. i is raised
        /// to 0 on the first MoveNext, so Index 0 is the first member, and an out-of-range Index
        /// returns null.
        /// </summary>
        public ModelRoleSetting this[int Index]
        {
            get
            {
                ModelRoleSetting result;
                int i = -1;
                ModelRoleSetting obj = null;
                if (m_orderlist == null)
                {
                    ModelRoleSettingsEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        i++;
                        //enum start with -1, first result of MoveNext() won't raise the counter!!!
                        obj = enumerator.Current;
                        if (i == Index)
                            return obj;
                    }
                    result = null;
                }
                else
                {
                    // An Index past the order list first appends each dictionary member whose id
                    // is not yet listed, each at the next free position. Example: 3 listed ids and
                    // 5 members; Index 4 appends two ids at positions 3 and 4, then returns the
                    // member at 4.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dobj = (DataObjectBase) de.Value;
                            Guid objid = dobj.Identification();
                            if (!m_orderlist.ContainsValue(objid))
                                m_orderlist.Add(m_orderlist.Count, dobj.Identification());
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        Guid key = m_orderlist[Index];
                        // Goes through the Guid indexer, so a listed id with no member gives null
                        // or an exception, depending on IndexerThrowsException.
                        result = this[key];
                    }
                    else
                        result = null;
                }
                return result;
            }
        }

        /// <summary>
        /// The checks run once, at creation; the returned enumerator yields typed ModelRoleSetting
        /// values.
        /// </summary>
        public ModelRoleSettingsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new ModelRoleSettingsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Returns null when no deleted members are found. Otherwise it returns a read-only,
        /// parentless collection flagged as trash, which shares root and where clause with this
        /// one.
        /// </summary>
        public ModelRoleSettings RummageTrashcan()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            ModelRoleSettings result = new ModelRoleSettings(null, true);
            result.m_isTrash     = true;
            result.Root(this.Root());
            result.m_WhereClause = this.m_WhereClause;
            foreach (DictionaryEntry entry in m_trashcan)
            {
                ModelRoleSetting member = (ModelRoleSetting) entry.Value;
                if (member != null)
                    result.m_diction.Add(member.Identification(), member);
            }
            // The data source is queried only when the local trashcan is empty. Loaded members are
            // cached in m_trashcan by id, and any failure is logged and leaves the result empty.
            if (result.Count == 0)
            {
                try
                {
                    result.Refresh(true);
                    foreach (DataObjectBase dobj in result)
                    {
                        m_trashcan[dobj.Identification()] = dobj;
                    }
                }
                catch (Exception e)
                {
                    Log.LOG.WriteError(e);
                }
            }
            if (result.Count == 0)
                return null;
            return result;
        }

        public override string ObjectType()      { return  "ProjectOrModelRoleSetting";         }
        internal override string IdentificationColumn()        { return "ID"; }
        internal override bool IsSsoMember()                   { return false;                }
        internal override bool MultipleParentType()            { return true;                 }
        internal override bool CheckoutEnabled()               { return true;                 }
        /// <summary>
        /// The cast throws InvalidCastException when the parent is some other type than ModelRole;
        /// a null parent gives null.
        /// </summary>
        internal ModelRole Parent { get { return (ModelRole) m_Parent; } }

        /// <summary>
        /// A member that is already valid, or that is checked out, keeps its values; only otherwise
        /// is the row copied in. The StampStatus column then sets its status and PostInitialize
        /// follows; exceptions there are ignored.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            System.Guid mid = new System.Guid(dr[IdentificationColumn()].ToString());

            ModelRoleSetting member = Root().Factory.CreateModelRoleSetting(mid, this, IsReadOnly);

            if (member != null)
            {
                if (!member.IsValid)
                {
                    if (!member.IsCheckedout)
                    {
                        member.Refresh(dr);
                    }
                }
            }
            try
            {
                EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
                member.InitStatus(status , false);
                member.PostInitialize();
            }
            catch (Exception Ex)
            {
            }
            return member;
        }

        /// <summary>
        /// Uses a new random Guid, then Add(Guid).
        /// </summary>
        public ModelRoleSetting Add()
        {
            System.Guid newGuid = System.Guid.NewGuid();
            return this.Add(newGuid);
        }

        /// <summary>
        /// Read-only collections throw CollectionIsReadOnlyException. Otherwise the member is
        /// marked New, gets its IDRole from the parent's identification, is initialized and added.
        /// A null from the factory gives a null result.
        /// </summary>
        public ModelRoleSetting Add(System.Guid id)
        {
            this.OnAccess();
            ModelRoleSetting result = null;
            if (!this.IsReadOnly)
            {
                ModelRoleSetting newObj = this.Root().Factory.CreateModelRoleSetting(id, this, this.IsReadOnly);
                if (newObj != null)
                {
                    newObj.InitStatus(EObjectStatus.New, true);
                    newObj.IDRole = this.m_Parent.Identification();
                    newObj.PostInitialize();
                    AddMemberToCollection(newObj);
                    result = newObj;
                }
            }
            else
                throw new CollectionIsReadOnlyException(this.ObjectType());
            return result;
        }

        /// <summary>
        /// Casts the Value of each DictionaryEntry from the base enumerator to ModelRoleSetting.
        /// </summary>
        public class ModelRoleSettingsEnumerator
        {

            public ModelRoleSettingsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ModelRoleSetting Current
            {
                get
                {
                    DictionaryEntry entry = (DictionaryEntry) baseEnumerator.Current;
                    return (ModelRoleSetting) entry.Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }

            private IEnumerator baseEnumerator;
        }
    }
}
