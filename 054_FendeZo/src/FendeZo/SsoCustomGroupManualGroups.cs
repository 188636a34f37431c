namespace FendeZo
{
    using AlnoLix.ServerAPI;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The collection of links between SSO custom groups and SSO manual groups, keyed by Guid.
    /// </summary>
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
            return new SsoCustomGroupManualGroupsEnumerator(this.m_Collection.Values.GetEnumerator());
        }

        /// <summary>
        /// A key that is not a valid Guid string throws from the Guid constructor, and that error
        /// is wrapped like a missing key.
        /// </summary>
        [DispId(0xc350), Description("Returns a SsoCustomGroupManualGroup object by key. the function returns an exception if the key does not exist.")]
        public SsoCustomGroupManualGroup ItemByGuid(string key)
        {
            try
            {
                base.CheckTimeStamp();
                this.OnAccess();
                object obj1 = this.m_Collection[new Guid(key)];
                if (obj1 == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (SsoCustomGroupManualGroup) obj1;
            }
            catch (Exception exception1)
            {
                throw new COMTreeException(exception1);
            }
        }

        internal SsoCustomGroupManualGroup ItemByGuid(Guid key)
        {
            try
            {
                base.CheckTimeStamp();
                this.OnAccess();
                object obj1 = this.m_Collection[key];
                if (obj1 == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (SsoCustomGroupManualGroup) obj1;
            }
            catch (Exception exception1)
            {
                throw new COMTreeException(exception1);
            }
        }

        /// <summary>
        /// This walks the enumerator from the start, so the cost grows with the index; a negative
        /// or too large index returns null.
        /// </summary>
        [DispId(50001), Description("Returns a SsoCustomGroupManualGroup object by numeric index. The function returns null if no SsoCustomGroupManualGroup object with the given index was found.")]
        public SsoCustomGroupManualGroup Item(int Index)
        {
            try
            {
                int num1 = -1;
                SsoCustomGroupManualGroup group1 = null;
                SsoCustomGroupManualGroupsEnumerator enumerator1 = this.GetStrongEnumerator();
                while (enumerator1.MoveNext())
                {
                    num1++;
                    group1 = (SsoCustomGroupManualGroup) enumerator1.Current;
                    if (num1 == Index)
                    {
                        return group1;
                    }
                }
                return null;
            }
            catch (Exception exception1)
            {
                throw new COMTreeException(exception1);
            }
        }

        /// <summary>
        /// Items already in the trashcan are used first; the database is read only when none are
        /// cached.
        /// </summary>
        [DispId(50005), Description("Returns the deleted SsoCustomGroupManualGroups which were moved to the trashcan. A checkin empties the trashcan.")]
        public SsoCustomGroupManualGroups Trashcan()
        {
            try
            {
                base.CheckTimeStamp();
                this.OnAccess();
                SsoCustomGroupManualGroups groups1 = new SsoCustomGroupManualGroups(null, true);
                groups1.m_isTrash = true;
                groups1.SetRoot(this.Root);
                foreach (DictionaryEntry entry in this.m_trashcan)
                {
                    SsoCustomGroupManualGroup group1 = (SsoCustomGroupManualGroup) entry.Value;
                    if (group1 != null)
                    {
                        groups1.m_Collection.Add(group1.Identification(), group1);
                    }
                }
                if (groups1.Count == 0)
                {
                    try
                    {
                        // Items read here are cached in m_trashcan for the next call; a failure is
                        // only logged, and an empty result follows.
                        groups1.Refresh(true);
                        foreach (DataObjectBase base2 in (IEnumerable) groups1)
                        {
                            this.m_trashcan[base2.Identification()] = base2;
                        }
                    }
                    catch (Exception exception2)
                    {
                        AlnoLix.Tools.Log.LOG.WriteError(exception2, new string[0]);
                    }
                }
                // An empty trashcan returns null, not an empty collection.
                if (groups1.Count == 0)
                {
                    return null;
                }
                return groups1;
            }
            catch (Exception exception1)
            {
                throw new COMTreeException(exception1);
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

        /// <summary>
        /// A checked-out valid member is not refreshed from the row, so local changes survive a
        /// reload.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid key = new Guid(dr[this.IdentificationColumn()].ToString());
            SsoCustomGroupManualGroup group1 = this.Root.Factory.CreateSsoCustomGroupManualGroup(key, this, base.IsReadOnly);
            if (group1 != null)
            {
                if (!group1.IsValid || !group1.IsCheckedout)
                {
                    group1.Refresh(dr);
                }
            }
            // A missing or bad StampStatus column is ignored on purpose, and the member is still
            // returned without a status.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus status1 = (AlnoLix.ServerAPI.Database.EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
                // This line throws if the factory returned null, and that error is also swallowed
                // by the catch.
                group1.InitStatus(status1, false);
                group1.PostInitialize();
            }
            catch (Exception)
            {
            }
            return group1;
        }

        [DispId(50010), Description("Create a new SsoCustomGroupManualGroup object and add it to the collection")]
        public SsoCustomGroupManualGroup Add()
        {
            try
            {
                this.OnAccess();
                if (base.IsReadOnly)
                {
                    throw new CollectionIsReadOnlyException(this.ObjectType());
                }
                // Without a factory result, the method returns null and nothing is added.
                SsoCustomGroupManualGroup group1 = null;
                Guid id1 = Guid.NewGuid();
                SsoCustomGroupManualGroup group3 = this.Root.Factory.CreateSsoCustomGroupManualGroup(id1, this, base.IsReadOnly);
                if (group3 != null)
                {
                    group3.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.os_New, true);
                    // The exact type is compared, so a subclass of the parent type does not set
                    // the link.
                    if (this.m_Parent.GetType() == typeof(SsoCustomGroup))
                    {
                        group3.SsoCustomGroup = (SsoCustomGroup) this.m_Parent;
                    }
                    if (this.m_Parent.GetType() == typeof(SsoManualGroup))
                    {
                        group3.SsoManualGroup = (SsoManualGroup) this.m_Parent;
                    }
                    // The parent link is set before PostInitialize and before the member is added
                    // to the collection.
                    group3.PostInitialize();
                    this.AddMemberToCollection(group3);
                    group1 = group3;
                }
                return group1;
            }
            catch (Exception exception1)
            {
                throw new COMTreeException(exception1);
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
