/*
 * Keeps a keyed set of SettingValue members and offers lookup by Guid or by position, creation of
 * new members and retrieval of trashed members. Guid lookup and enumeration first call
 * CheckTimeStamp and OnAccess. The positional indexer either counts through the enumerator or maps
 * through m_orderlist to a Guid and reuses the Guid indexer. CreateMember turns a data row into a
 * member through the root's factory, and Add creates a member with New status and inserts it with
 * AddMemberToCollection.
 */
using System;
using AlnoLix.Logs;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    public class SettingValues : DataCollectionBase
    {
        protected internal SettingValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }
        #region indexer
        /// <summary>
        /// A missing key throws MemberDoesNotExistOrIsNotAccessibleException only when the root's
        /// IndexerThrowsException flag is set; otherwise the result is null.
        /// </summary>
        public SettingValue this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (SettingValue)obj;
            }
        }
        #endregion

        #region indexer
        /// <summary>
        /// Without m_orderlist, position follows enumeration order, and an index past the end or
        /// below zero gives null. With it, an index beyond the list first appends the IDs of
        /// dictionary members not yet listed. For example, with 3 listed and 5 in the dictionary,
        /// Index 4 adds two IDs at positions 3 and 4 and then resolves. An index that is still not
        /// below the count returns null.
        /// </summary>
        public SettingValue this[int Index]
        {
            get
            {
                int i = -1;
                SettingValue obj = null;

                if (m_orderlist == null)
                {
                    SettingValuesEnumerator enumer = this.GetEnumerator();
                    while (enumer.MoveNext())
                    {
                        i++;
                        obj = enumer.Current;
                        if (i == Index)
                        {
                            return obj;
                        }
                    }
                }
                else
                {
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (System.Collections.DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase dataObjectBase = (DataObjectBase)entry.Value;
                            Guid id = dataObjectBase.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                m_orderlist.Add(m_orderlist.Count, dataObjectBase.Identification());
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
        #endregion

        #region Enumerator
        /// <summary>
        /// Hides the base enumerator with a typed wrapper whose Current yields the SettingValue
        /// from each dictionary entry.
        /// </summary>
        public new SettingValues.SettingValuesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new SettingValues.SettingValuesEnumerator(base.GetEnumerator());
        }
        #endregion

        #region RummageTrashcan
        /// <summary>
        /// Returns a read-only trash collection that shares this collection's root and filter. It
        /// is filled from cached m_trashcan entries, skipping null values. If there are none, it
        /// calls Refresh(true) and caches every loaded member back into m_trashcan by ID. Load
        /// errors are logged and swallowed, and an empty result is returned as null rather than as
        /// an empty collection.
        /// </summary>
        public SettingValues RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            SettingValues results = new SettingValues(null, true);
            results.m_isTrash = true;
            results.Root(Root());
            results.m_WhereClause = m_WhereClause;
            foreach (object obj in m_trashcan)
            {
                SettingValue member = (SettingValue)((System.Collections.DictionaryEntry)obj).Value;
                if (member != null)
                {
                    results.m_diction.Add(member.Identification(), member);
                }
            }

            if (results.Count == 0)
            {
                try
                {
                    results.Refresh(true);
                    foreach (DataObjectBase trashed in results)
                    {
                        m_trashcan[trashed.Identification()] = trashed;
                    }
                }
                catch (Exception error)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(error);
                }
            }
            if (results.Count == 0)
            {
                return null;
            }
            return results;
        }
        #endregion

        #region overrides DataCollectionBase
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
        #endregion

        #region overrides DataCollectionBase
        public override string ObjectType()
        {
            return "SettingValue";
        }
        /// <summary>
        /// The row's ID column has to hold Guid text, since new Guid throws on other text. A member
        /// that is already valid or checked out keeps its state instead of being refreshed from the
        /// row.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            SettingValue o = Root().Factory.CreateSettingValue(id, this, IsReadOnly);
            if (o != null && !o.IsValid && !o.IsCheckedout)
            {
                o.Refresh(dr);
            }

            
            // Any failure reading StampStatus or initialising status is swallowed, for example a
            // row without that column or a null factory result. Whatever the factory produced,
            // even null, is returned.
            try
            {
                EObjectStatus stampStatus = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
                o.InitStatus(stampStatus, false);
                o.PostInitialize();
            }
            catch (Exception)
            { }

            return o;
        }
        #endregion

        #region Add()
        public SettingValue Add()
        {
            return Add(System.Guid.NewGuid());
        }
        #endregion

        #region Add( Guid id)
        /// <summary>
        /// Throws CollectionIsReadOnlyException on a read-only collection. If the factory returns
        /// null, nothing is added and null is returned.
        /// </summary>
        public SettingValue Add(Guid id)
        {
            OnAccess();
            SettingValue newMember = null;
            if (!IsReadOnly)
            {
                SettingValue o = Root().Factory.CreateSettingValue(id, this, IsReadOnly);
                if (o != null)
                {
                    o.InitStatus(EObjectStatus.New, true);
                    o.PostInitialize();
                    AddMemberToCollection(o);
                    newMember = o;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return newMember;
        }
        #endregion

        #region Enumerator
        public class SettingValuesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public SettingValuesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public SettingValue Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (SettingValue)((System.Collections.DictionaryEntry)obj).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
    }
}
