/*
 * Typed collection of user settings belonging to a project or model, built on DataCollectionBase's
 * dictionary of members keyed by GUID. Rows from the data source become members through
 * CreateMember, and new members come from Add. Callers read members by key, by position or through
 * the typed enumerator. RummageTrashcan exposes the trashcan as a separate read-only collection,
 * reusing cached entries and loading from the source only when there are none.
 */
using System;
using System.Data;
using System.Collections;
using System.ComponentModel;

namespace AlnoLix.Tree
{
    public class ProjectUserSettings : DataCollectionBase
    {
        protected internal ProjectUserSettings(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// An unknown key returns null unless the root's IndexerThrowsException flag is set, in
        /// which case it throws.
        /// </summary>
        public ProjectUserSetting this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object member = m_diction[key];
                if (member == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }

                return (ProjectUserSetting)member;
            }
        }

        /// <summary>
        /// Without an order list, the position is found by walking the enumerator, so cost grows
        /// with Index and an out-of-range or negative Index gives null. With an order list, a
        /// request past its end first appends every dictionary member not yet listed, in dictionary
        /// order, then resolves the key. Example: the order list holds 2 IDs and the dictionary 3
        /// members; Index 2 appends the third ID at position 2 and returns that member.
        /// </summary>
        public ProjectUserSetting this[int Index]
        {
            get
            {
                int aktindex = -1;
                ProjectUserSetting elem = null;

                if (m_orderlist == null)
                {
                    ProjectUserSettingsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        aktindex++;
                        elem = enumerator.Current;
                        if (aktindex == Index)
                        {
                            return elem;
                        }
                    }
                }
                else
                {
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)de.Value;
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

                return null;
            }
        }

        public ProjectUserSettingsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ProjectUserSettingsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Builds a detached read-only trash collection that shares this root and where clause, and
        /// copies in the non-null trashcan entries. Only when none exist is the trash refreshed
        /// from the source, with the results cached back into m_trashcan. Refresh failures are
        /// logged and swallowed, and an empty result returns null rather than an empty collection.
        /// </summary>
        public ProjectUserSettings RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            ProjectUserSettings trash = new ProjectUserSettings(null, true);
            trash.m_isTrash = true;
            trash.Root(Root());
            trash.m_WhereClause = m_WhereClause;
            foreach (DictionaryEntry de in m_trashcan)
            {
                ProjectUserSetting bo = (ProjectUserSetting)de.Value;
                if (bo != null)
                {
                    trash.m_diction.Add(bo.Identification(), bo);
                }
            }
            if (trash.Count == 0)
            {
                try
                {
                    trash.Refresh(true);
                    foreach (DataObjectBase member in trash)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception exp)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(exp);
                }
            }
            if (trash.Count == 0)
            {
                return null;
            }
            return trash;
        }

        public override string ObjectType()
        {
            return "ProjectOrModelUserSetting";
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

        internal new Project Parent
        {
            get
            {
                return (Project)m_Parent;
            }
        }

        /// <summary>
        /// The row's ID column must parse as a GUID, or the Guid constructor throws. The factory
        /// result is refreshed from the row only if it is not yet valid and not checked out, so a
        /// checked-out member is not overwritten from the row. Failures while reading StampStatus
        /// or initialising status are ignored, so a row without that column still yields a member.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ProjectUserSetting res = this.Root().Factory.CreateProjectUserSetting(id, this, IsReadOnly);
            if (res != null && !res.IsValid && !res.IsCheckedout)
            {
                res.Refresh(dr);
            }
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus stampStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                res.InitStatus(stampStatus, false);
                res.PostInitialize();
            }
            catch (Exception)
            {
            }
            return res;
        }

        public ProjectUserSetting Add()
        {
            return (Add(Guid.NewGuid()));
        }

        /// <summary>
        /// Throws for a read-only collection. Otherwise a factory-made member is marked New and
        /// linked to the owner through IDProjectOrModel before PostInitialize, then added. A null
        /// from the factory yields null and adds nothing.
        /// </summary>
        public ProjectUserSetting Add(Guid id)
        {
            OnAccess();
            ProjectUserSetting res = null;
            if (!IsReadOnly)
            {
                ProjectUserSetting obj = this.Root().Factory.CreateProjectUserSetting(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    obj.IDProjectOrModel = m_Parent.Identification();
                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                    res = obj;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }
            return res;
        }

        /// <summary>
        /// Unwraps the DictionaryEntry values of the base enumerator. Current is valid only after
        /// MoveNext has returned true.
        /// </summary>
        public class ProjectUserSettingsEnumerator
        {
            private IEnumerator baseEnumerator;

            public ProjectUserSettingsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ProjectUserSetting Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (ProjectUserSetting)((DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
