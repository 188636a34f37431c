/*
 * Keeps the SsoCustomGroupManualGroup members of one parent in m_Collection, keyed by Guid.
 * Members come either from data rows through CreateMember, which lets Root.Factory build each one,
 * or from Add, which creates a new member under a fresh Guid and links it to the parent group.
 * Public lookups check the time stamp and call OnAccess before reading, and wrap any failure in
 * COMTreeException. Trashcan gives a separate read-only view of deleted members, loading them from
 * storage when the cache is empty.
 */
namespace FendeZo
{
    using AlnoLix.ServerAPI;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ClassInterface(ClassInterfaceType.AutoDual), Description("The collection object for data type SsoCustomGroupManualGroup"), Guid("25e6fb42-2de9-4379-aca1-f491584558dd"), ComVisible(true)]
    public class SsoCustomGroupManualGroups : DataCollectionBase
    {
        protected internal SsoCustomGroupManualGroups(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        internal SsoCustomGroupManualGroupsEnumerator GetStrongEnumerator()
        {
            base.CheckTimeStamp();
            this.OnAccess();
            // Values are enumerated directly, so the typed enumerator casts each element without
            // going through a DictionaryEntry.
            return new SsoCustomGroupManualGroupsEnumerator(this.m_Collection.Values.GetEnumerator());
        }

        [DispId(0xc350), Description("Returns a SsoCustomGroupManualGroup object by key. the function returns an exception if the key does not exist.")]
        public SsoCustomGroupManualGroup ItemByGuid(string key)
        {
            try
            {
                base.CheckTimeStamp();
                this.OnAccess();
                // When the lookup gives null, the member is reported as missing. That throw sits
                // inside the try, so callers receive it wrapped in COMTreeException, just as they
                // receive a FormatException from a malformed key.
                object member = this.m_Collection[new Guid(key)];
                if (member == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (SsoCustomGroupManualGroup) member;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        internal SsoCustomGroupManualGroup ItemByGuid(Guid key)
        {
            try
            {
                base.CheckTimeStamp();
                this.OnAccess();
                // Same as the string overload but without parsing the key.
                object member = this.m_Collection[key];
                if (member == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (SsoCustomGroupManualGroup) member;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        [DispId(50001), Description("Returns a SsoCustomGroupManualGroup object by numeric index. The function returns null if no SsoCustomGroupManualGroup object with the given index was found.")]
        public SsoCustomGroupManualGroup Item(int Index)
        {
            try
            {
                // Counting starts at -1 so the first value is position 0; an index outside 0 to
                // Count-1 returns null.
                int i = -1;
                SsoCustomGroupManualGroup group = null;
                SsoCustomGroupManualGroupsEnumerator enumerator = this.GetStrongEnumerator();
                while (enumerator.MoveNext())
                {
                    i++;
                    group = enumerator.Current;
                    if (i == Index)
                    {
                        return group;
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        [DispId(50005), Description("Returns the deleted SsoCustomGroupManualGroups which were moved to the trashcan. A checkin empties the trashcan.")]
        public SsoCustomGroupManualGroups Trashcan()
        {
            try
            {
                base.CheckTimeStamp();
                this.OnAccess();
                // The view has no parent, is read-only and marked as trash, and shares this
                // collection's root.
                SsoCustomGroupManualGroups trash = new SsoCustomGroupManualGroups(null, true);
                trash.m_isTrash = true;
                trash.SetRoot(this.Root);
                foreach (DictionaryEntry entry in this.m_trashcan)
                {
                    SsoCustomGroupManualGroup group = (SsoCustomGroupManualGroup) entry.Value;
                    if (group != null)
                    {
                        // Cached deleted members are keyed by identification; null entries are
                        // skipped.
                        trash.m_Collection.Add(group.Identification(), group);
                    }
                }
                if (trash.Count == 0)
                {
                    try
                    {
                        // With nothing cached, the trash view loads deleted members itself. Each
                        // one is stored back into m_trashcan, so later calls find them without
                        // reloading.
                        trash.Refresh(true);
                        foreach (DataObjectBase deleted in (IEnumerable) trash)
                        {
                            this.m_trashcan[deleted.Identification()] = deleted;
                        }
                    }
                    catch (Exception ex2)
                    {
                        // A failure while loading the trash is logged and swallowed, leaving the
                        // view empty.
                        AlnoLix.Tools.Log.LOG.WriteError(ex2, new string[0]);
                    }
                }
                if (trash.Count == 0)
                {
                    // An empty trashcan gives null, not an empty collection.
                    return null;
                }
                return trash;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "SsoCustomGroupManualGroup";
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

        internal DataObjectBase Parent
        {
            get
            {
                return this.m_Parent;
            }
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The identification column is read as a string and parsed into the Guid key passed to
            // the factory.
            Guid key = new Guid(dr[this.IdentificationColumn()].ToString());
            SsoCustomGroupManualGroup group = this.Root.Factory.CreateSsoCustomGroupManualGroup(key, this, base.IsReadOnly);
            if (group != null)
            {
                // The row is applied only when the member is invalid or not checked out, so a
                // valid checked-out member keeps its local edits.
                if (!group.IsValid || !group.IsCheckedout)
                {
                    group.Refresh(dr);
                }
            }
            try
            {
                // Status comes from the StampStatus column. Any error here, including a missing
                // column or a null member, is swallowed. The member is then returned as it stands,
                // which is null when the factory gave none.
                AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
                group.InitStatus(status, false);
                group.PostInitialize();
            }
            catch (Exception)
            {
            }
            return group;
        }

        [DispId(50010), Description("Create a new SsoCustomGroupManualGroup object and add it to the collection")]
        public SsoCustomGroupManualGroup Add()
        {
            try
            {
                this.OnAccess();
                if (base.IsReadOnly)
                {
                    // Read-only collections refuse new members before any Guid is created.
                    throw new CollectionIsReadOnlyException(this.ObjectType());
                }
                SsoCustomGroupManualGroup group = null;
                Guid id = Guid.NewGuid();
                SsoCustomGroupManualGroup newGroup = this.Root.Factory.CreateSsoCustomGroupManualGroup(id, this, base.IsReadOnly);
                if (newGroup != null)
                {
                    newGroup.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    // An exact runtime type comparison picks which reference to set; a parent of a
                    // derived type sets neither.
                    if (this.m_Parent.GetType() == typeof(SsoCustomGroup))
                    {
                        newGroup.SsoCustomGroup = (SsoCustomGroup) this.m_Parent;
                    }
                    if (this.m_Parent.GetType() == typeof(SsoManualGroup))
                    {
                        newGroup.SsoManualGroup = (SsoManualGroup) this.m_Parent;
                    }
                    // PostInitialize runs after status and parent are set and before the member
                    // joins the collection.
                    newGroup.PostInitialize();
                    this.AddMemberToCollection(newGroup);
                    group = newGroup;
                }
                // Null when the factory produced nothing, in which case nothing is added.
                return group;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        internal class SsoCustomGroupManualGroupsEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoCustomGroupManualGroupsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }

            public SsoCustomGroupManualGroup Current
            {
                get
                {
                    return (SsoCustomGroupManualGroup) this.baseEnumerator.Current;
                }
            }
        }
    }
}
