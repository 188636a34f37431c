/*
 * Holds the role values that belong to one parent object, keyed by Guid in the base class
 * dictionary, and builds each member from a database row through the root's factory. Lookups by
 * key or by position, and the enumerator, first call CheckTimeStamp and OnAccess. Add creates a
 * member marked New, links it to a ProjectVariable parent when there is one, and registers it in
 * the collection. RummageTrashcan returns a separate read-only collection of removed members. It
 * fills that collection from this collection's trashcan, or from a refresh when the trashcan holds
 * nothing.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using System;
    using System.Collections;
    using System.Data;
    using AlnoLix.Tools.Log;

    /// <summary>
    /// m_diction maps each member's Guid to the member, and m_orderlist, when present, maps a
    /// position to a member Guid.
    /// </summary>
    public class ProjectVariableRoleValues : DataCollectionBase
    {
        protected internal ProjectVariableRoleValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// An unknown key returns null, unless the root's IndexerThrowsException flag is set, in
        /// which case MemberDoesNotExistOrIsNotAccessibleException is thrown.
        /// </summary>
        public ProjectVariableRoleValue this[Guid key]
        {
            get
            {
                this.CheckTimeStamp();
                base.OnAccess();
                object member = m_diction[key];
                if ((member == null) && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (ProjectVariableRoleValue)member;
            }
        }

        /// <summary>
        /// Without an order list, the enumerator is walked and the member at step Index is
        /// returned. If the walk ends first, the result is null, and a negative index also gives
        /// null.
        /// </summary>
        public ProjectVariableRoleValue this[int Index]
        {
            get
            {
                int num = -1;
                ProjectVariableRoleValue roleValue = null;
                if (this.m_orderlist == null)
                {
                    ProjectVariableRoleValuesEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        num++;
                        roleValue = enumerator.Current;
                        if (num == Index)
                        {
                            return roleValue;
                        }
                    }
                    return null;
                }
                // When the index is past the known positions, each dictionary member that has no
                // position yet is appended at the next free position. For example, with positions
                // 0 and 1 holding A and B and the dictionary holding A, B and C, C gets position
                // 2, and index 2 then resolves to it.
                if (Index >= this.m_orderlist.Count)
                {
                    foreach (DictionaryEntry entry in this.m_diction)
                    {
                        DataObjectBase member = (DataObjectBase)entry.Value;
                        Guid key = member.Identification();
                        if (!this.m_orderlist.ContainsValue(key))
                        {
                            this.m_orderlist.Add(this.m_orderlist.Count, member.Identification());
                        }
                    }
                }
                // Positions resolve through the Guid indexer, so a missing member follows the same
                // null-or-exception rule as a key lookup.
                if (Index < this.m_orderlist.Count)
                {
                    object id = this.m_orderlist[Index];
                    return this[(Guid)id];
                }
                // This line is reached only when the index is still beyond the order list after it
                // was filled; roleValue is never assigned on this path, so the result is null.
                return roleValue;
            }
        }

        /// <summary>
        /// Wraps the base enumerator so callers get typed members instead of dictionary entries.
        /// </summary>
        public ProjectVariableRoleValuesEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new ProjectVariableRoleValuesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Builds a separate collection and leaves this one unchanged. The result has no parent, is
        /// read-only and is flagged as trash, but it shares this collection's root and where
        /// clause.
        /// </summary>
        public ProjectVariableRoleValues RummageTrashcan()
        {
            this.CheckTimeStamp();
            base.OnAccess();
            ProjectVariableRoleValues values = new ProjectVariableRoleValues(null, true)
            {
                m_isTrash = true
            };
            values.Root(this.Root());
            values.m_WhereClause = base.m_WhereClause;
            // Null trashcan entries are skipped.
            foreach (DictionaryEntry entry in this.m_trashcan)
            {
                ProjectVariableRoleValue roleValue = (ProjectVariableRoleValue)entry.Value;
                if (roleValue != null)
                {
                    values.m_diction.Add(roleValue.Identification(), roleValue);
                }
            }
            // The store is queried only when the trashcan gave nothing. Each member found is then
            // written back into this collection's trashcan under its Guid, so a later call finds
            // it there without another refresh. Any failure is logged and treated as an empty
            // result.
            if (values.Count == 0)
            {
                try
                {
                    values.Refresh(true);
                    foreach (DataObjectBase member in values)
                    {
                        this.m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception exception)
                {
                    LOG.WriteError(exception, new string[0]);
                }
            }
            // When the trash is empty, callers get null rather than an empty collection.
            if (values.Count == 0)
            {
                return null;
            }
            return values;
        }

        public override string ObjectType()
        {
            return "ProjectVariableRoleValue";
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
        /// Reads the member Guid from the ID column and lets the factory supply the instance, with
        /// this collection as parent.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid gGuid = new Guid(dr[this.IdentificationColumn()].ToString());
            ProjectVariableRoleValue item = this.Root().Factory.CreateProjectVariableRoleValue(gGuid, this, base.IsReadOnly);
            // An instance that is already valid or checked out keeps its current field values
            // instead of taking the row's.
            if ((item != null) && (!item.IsValid && !item.IsCheckedout))
            {
                item.Refresh(dr);
            }
            // A failure while reading or applying StampStatus is swallowed; for instance, a DBNull
            // value that Convert.ToInt32 cannot convert leaves the status and PostInitialize
            // unapplied. The item is returned either way.
            try
            {
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                item.InitStatus(status, false);
                item.PostInitialize();
            }
            catch (Exception)
            {
            }
            return item;
        }

        public ProjectVariableRoleValue Add()
        {
            return this.Add(Guid.NewGuid());
        }

        /// <summary>
        /// Throws CollectionIsReadOnlyException on a read-only collection, and returns null when
        /// the factory yields no object.
        /// </summary>
        public ProjectVariableRoleValue Add(Guid id)
        {
            base.OnAccess();
            ProjectVariableRoleValue item = null;
            if (!base.IsReadOnly)
            {
                ProjectVariableRoleValue roleValue = this.Root().Factory.CreateProjectVariableRoleValue(id, this, base.IsReadOnly);
                if (roleValue != null)
                {
                    // The member is marked New and linked to its parent when the parent is a
                    // ProjectVariable; any other parent leaves the link unset. It is then
                    // initialised and only after that added to the collection.
                    roleValue.InitStatus(EObjectStatus.New, true);
                    if (this.m_Parent is ProjectVariable)
                    {
                        roleValue.ProjectVariable = (ProjectVariable)this.m_Parent;
                    }
                    roleValue.PostInitialize();
                    base.AddMemberToCollection(roleValue);
                    item = roleValue;
                }
                return item;
            }
            throw new CollectionIsReadOnlyException(this.ObjectType());
        }

        /// <summary>
        /// Typed wrapper whose Current unpacks the DictionaryEntry produced by the base enumerator
        /// and casts its Value.
        /// </summary>
        public class ProjectVariableRoleValuesEnumerator
        {
            private IEnumerator baseEnumerator;

            public ProjectVariableRoleValuesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public ProjectVariableRoleValue Current
            {
                get
                {
                    object current = this.baseEnumerator.Current;
                    DictionaryEntry entry = (DictionaryEntry)current;
                    return (ProjectVariableRoleValue)entry.Value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
    }
}
