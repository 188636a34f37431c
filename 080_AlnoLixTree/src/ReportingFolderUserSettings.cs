/*
 * Keeps the user settings of a reporting folder in a Guid-keyed collection built on
 * DataCollectionBase, and builds each member from a database row through the root's factory. Reads
 * through either indexer or the enumerator start with CheckTimeStamp and OnAccess. Positional
 * reads may first extend an order list with members that have no position. Add ties each new
 * setting to the parent folder through IDFolderReport before registering it. RummageTrashcan
 * returns removed settings as a separate read-only collection, and queries the store only when the
 * local trashcan is empty.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using System;
    using System.Collections;
    using System.Data;

    public class ReportingFolderUserSettings : DataCollectionBase
    {
        protected internal ReportingFolderUserSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Unknown keys return null, unless the root's IndexerThrowsException flag makes them throw
        /// MemberDoesNotExistOrIsNotAccessibleException.
        /// </summary>
        public ReportingFolderUserSetting this[Guid key]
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
                return (ReportingFolderUserSetting)member;
            }
        }

        /// <summary>
        /// When there is no order list, the enumerator is stepped through and the member reached at
        /// step Index is returned; negative or out-of-range indexes give null.
        /// </summary>
        public ReportingFolderUserSetting this[int Index]
        {
            get
            {
                int num = -1;
                ReportingFolderUserSetting setting = null;
                if (this.m_orderlist == null)
                {
                    ReportingFolderUserSettingsEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        num++;
                        setting = enumerator.Current;
                        if (num == Index)
                        {
                            return setting;
                        }
                    }
                    return null;
                }
                // Every dictionary member not yet in the order list is given the next free
                // position. For example, with positions 0 to 1 filled and a dictionary of 4
                // members, index 3 causes the other two to take positions 2 and 3.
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
                // The lookup goes through the Guid indexer, so a missing member gives null or an
                // exception depending on the root's flag.
                if (Index < this.m_orderlist.Count)
                {
                    object id = this.m_orderlist[Index];
                    return this[(Guid)id];
                }
                // Only an index beyond every position after filling reaches this line, and setting
                // is null here.
                return setting;
            }
        }

        public ReportingFolderUserSettingsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new ReportingFolderUserSettingsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// The trash collection is new, has no parent, is read-only and is flagged as trash; it
        /// takes over the root and where clause of this collection, and non-null trashcan entries
        /// go in first.
        /// </summary>
        public ReportingFolderUserSettings RummageTrashcan()
        {
            this.CheckTimeStamp();
            base.OnAccess();
            ReportingFolderUserSettings settings = new ReportingFolderUserSettings(null, true)
            {
                m_isTrash = true
            };
            settings.Root(this.Root());
            settings.m_WhereClause = base.m_WhereClause;
            foreach (DictionaryEntry entry in this.m_trashcan)
            {
                ReportingFolderUserSetting setting = (ReportingFolderUserSetting)entry.Value;
                if (setting != null)
                {
                    settings.m_diction.Add(setting.Identification(), setting);
                }
            }
            // If the trashcan supplied nothing, a refresh is attempted, and each loaded member is
            // cached in this trashcan by Guid for later calls. A failure is only logged.
            if (settings.Count == 0)
            {
                try
                {
                    settings.Refresh(true);
                    foreach (DataObjectBase member in settings)
                    {
                        this.m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception exception)
                {
                    LOG.WriteError(exception, new string[0]);
                }
            }
            // Null signals that no removed settings exist.
            if (settings.Count == 0)
            {
                return null;
            }
            return settings;
        }

        /// <summary>
        /// This string is the type name passed to the exceptions thrown by this collection.
        /// </summary>
        public override string ObjectType()
        {
            return "ReportingObjectUserSetting";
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
        /// An unchecked cast that requires the collection to belong to a ReportingFolder.
        /// </summary>
        internal ReportingFolder Parent
        {
            get
            {
                return (ReportingFolder)this.m_Parent;
            }
        }

        /// <summary>
        /// The member Guid comes from the ID column. The row is applied only when the factory's
        /// instance is neither valid nor checked out, which leaves existing valid or checked-out
        /// instances untouched.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid gGuid = new Guid(dr[this.IdentificationColumn()].ToString());
            ReportingFolderUserSetting item = this.Root().Factory.CreateReportingFolderUserSetting(gGuid, this, base.IsReadOnly);
            if ((item != null) && (!item.IsValid && !item.IsCheckedout))
            {
                item.Refresh(dr);
            }
            // Errors while converting or applying StampStatus, for example on a DBNull value, are
            // ignored, so status and PostInitialize may be missing on the returned item.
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

        /// <summary>
        /// Uses a fresh Guid from Guid.NewGuid.
        /// </summary>
        public ReportingFolderUserSetting Add()
        {
            return this.Add(Guid.NewGuid());
        }

        /// <summary>
        /// On a read-only collection this throws CollectionIsReadOnlyException, and it returns null
        /// when the factory returns null. Otherwise the setting is marked New, receives the
        /// parent's Guid in IDFolderReport, is initialised and is then added to the collection.
        /// </summary>
        public ReportingFolderUserSetting Add(Guid id)
        {
            base.OnAccess();
            ReportingFolderUserSetting item = null;
            if (!base.IsReadOnly)
            {
                ReportingFolderUserSetting setting = this.Root().Factory.CreateReportingFolderUserSetting(id, this, base.IsReadOnly);
                if (setting != null)
                {
                    setting.InitStatus(EObjectStatus.New, true);
                    setting.IDFolderReport = this.m_Parent.Identification();
                    setting.PostInitialize();
                    base.AddMemberToCollection(setting);
                    item = setting;
                }
                return item;
            }
            throw new CollectionIsReadOnlyException(this.ObjectType());
        }

        /// <summary>
        /// Typed wrapper that casts the value of each DictionaryEntry from the base enumerator to
        /// ReportingFolderUserSetting.
        /// </summary>
        public class ReportingFolderUserSettingsEnumerator
        {
            private IEnumerator baseEnumerator;

            public ReportingFolderUserSettingsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public ReportingFolderUserSetting Current
            {
                get
                {
                    object current = this.baseEnumerator.Current;
                    DictionaryEntry entry = (DictionaryEntry)current;
                    return (ReportingFolderUserSetting)entry.Value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
    }
}
