/*
 * Keyed collection of ModelRolePermission objects built on DataCollectionBase. Members are looked
 * up by Guid in m_diction or by position, walked through a typed enumerator, created from data
 * rows through the root's factory, and added as new objects when the collection is writable.
 * Lookups and enumeration first call CheckTimeStamp and OnAccess. RummageTrashcan builds a
 * separate read-only collection of deleted members, first from the local trashcan and otherwise by
 * refreshing from the data source, and copies anything it loads back into the trashcan.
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
    public class ModelRolePermissions: DataCollectionBase
    {
        protected internal ModelRolePermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly) {}

        /// <summary>
        /// Returns the member stored under key. A missing key yields null, unless the root's
        /// IndexerThrowsException is set, in which case
        /// MemberDoesNotExistOrIsNotAccessibleException is thrown instead.
        /// </summary>
        public ModelRolePermission this[System.Guid key]
        {
            get
            {
                this.CheckTimeStamp();
                this.OnAccess();
                object result = m_diction[key];
                if ((result == null) && Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                return (ModelRolePermission) result;
            }
        }

        /// <summary>
        /// With no order list, position follows enumeration order: i starts at -1 and is raised
        /// before each comparison, so Index 0 matches the first member. A negative Index, or one
        /// past the end, gives null.
        /// </summary>
        public ModelRolePermission this[int Index]
        {
            get
            {
                ModelRolePermission result;
                int i = -1;
                ModelRolePermission obj = null;
                if (m_orderlist == null)
                {
                    ModelRolePermissionsEnumerator enumerator = this.GetEnumerator();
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
                    // When Index lies beyond the order list, the list is first extended with each
                    // dictionary member not yet in it, each appended at key m_orderlist.Count.
                    // Example: the list holds 2 ids and the dictionary 3 members; Index 2 adds the
                    // missing id at position 2 and then returns that member.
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
                        // Resolves through the Guid indexer, so the timestamp check, the access
                        // hook and the IndexerThrowsException rule apply here too.
                        result = this[key];
                    }
                    else
                        result = null;
                }
                return result;
            }
        }

        /// <summary>
        /// CheckTimeStamp and OnAccess run once, when the enumerator is created, not on every step;
        /// the wrapper hands out typed members.
        /// </summary>
        public ModelRolePermissionsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new ModelRolePermissionsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// The result has no parent, is read-only, shares this collection's root and where clause,
        /// and is flagged as trash so a refresh loads deleted members.
        /// </summary>
        public ModelRolePermissions RummageTrashcan()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            ModelRolePermissions result = new ModelRolePermissions(null, true);
            result.m_isTrash     = true;
            result.Root(this.Root());
            result.m_WhereClause = this.m_WhereClause;
            foreach (DictionaryEntry entry in m_trashcan)
            {
                ModelRolePermission member = (ModelRolePermission) entry.Value;
                if (member != null)
                    result.m_diction.Add(member.Identification(), member);
            }
            // Only when the local trashcan gave nothing is the result refreshed from the data
            // source. What it loads is stored in m_trashcan by id, so a later call finds it
            // locally. An error here is logged and leaves the result empty.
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
            // An empty trash yields null rather than an empty collection, so callers must check
            // for null.
            if (result.Count == 0)
                return null;
            return result;
        }

        public override string ObjectType()      { return  "ProjectOrModelRolePermission";         }
        internal override string IdentificationColumn()        { return "ID"; }
        internal override bool IsSsoMember()                   { return false;                }
        internal override bool MultipleParentType()            { return true;                 }
        internal override bool CheckoutEnabled()               { return true;                 }

        /// <summary>
        /// Builds a member for one data row. The id is parsed from the ID column's text and the
        /// factory supplies the object. The row is copied in only if the object is neither valid
        /// nor checked out, so a checked-out member keeps its current values. Its status then comes
        /// from the StampStatus column and PostInitialize runs; exceptions from that step are
        /// discarded.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            System.Guid mid = new System.Guid(dr[IdentificationColumn()].ToString());

            ModelRolePermission member = Root().Factory.CreateModelRolePermission(mid, this, IsReadOnly);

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
        /// Creates a member under a fresh random Guid, through Add(Guid).
        /// </summary>
        public ModelRolePermission Add()
        {
            System.Guid newGuid = System.Guid.NewGuid();
            return this.Add(newGuid);
        }

        /// <summary>
        /// Throws CollectionIsReadOnlyException on a read-only collection. Otherwise the new member
        /// is marked New, linked to the parent when that parent is a ModelRole, initialized and
        /// added. Returns null if the factory gives no object.
        /// </summary>
        public ModelRolePermission Add(System.Guid id)
        {
            this.OnAccess();
            ModelRolePermission result = null;
            if (!this.IsReadOnly)
            {
                ModelRolePermission newObj = this.Root().Factory.CreateModelRolePermission(id, this, this.IsReadOnly);
                if (newObj != null)
                {
                    newObj.InitStatus(EObjectStatus.New, true);
                    if (this.m_Parent is ModelRole)
                        newObj.ModelRole = (ModelRole) this.m_Parent;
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
        /// Typed view over the base dictionary enumerator: each Current is a DictionaryEntry whose
        /// Value is cast to ModelRolePermission.
        /// </summary>
        public class ModelRolePermissionsEnumerator
        {

            public ModelRolePermissionsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ModelRolePermission Current
            {
                get
                {
                    DictionaryEntry entry = (DictionaryEntry) baseEnumerator.Current;
                    return (ModelRolePermission) entry.Value;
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
