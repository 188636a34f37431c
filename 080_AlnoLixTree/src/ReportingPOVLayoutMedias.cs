/*
 * Manages a typed collection of ReportingPOVLayoutMedia objects on top of DataCollectionBase. Add
 * creates new members through the root's factory, marks them New, links them to a
 * ReportingPOVLayout parent and registers them. CreateMember builds members from database rows and
 * applies each row's StampStatus. Readers use GetEnumerator, the int and Guid indexers, or
 * RummageTrashcan, which returns deleted members as a separate read-only collection.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using System;
    using System.Collections;
    using System.Data;
    using System.Runtime.InteropServices;

    public class ReportingPOVLayoutMedias : DataCollectionBase
    {
        protected internal ReportingPOVLayoutMedias(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        public ReportingPOVLayoutMedia Add()
        {
            return this.Add(Guid.NewGuid());
        }

        /// <summary>
        /// Throws CollectionIsReadOnlyException on a read-only collection, and returns null if the
        /// factory yields no object. The order of steps is fixed: status New and the parent layout
        /// link are set before PostInitialize runs, and the member joins the collection only after
        /// that.
        /// </summary>
        public ReportingPOVLayoutMedia Add(Guid id)
        {
            this.OnAccess();
            ReportingPOVLayoutMedia item = null;
            if (!base.IsReadOnly)
            {
                ReportingPOVLayoutMedia media = base.Root().Factory.CreateReportingPOVLayoutMedia(id, this, base.IsReadOnly);
                if (media == null)
                {
                    return item;
                }
                media.InitStatus(EObjectStatus.New, true);
                // MultipleParentType returns true, so this collection can sit under other parent
                // types. The layout link is set only when the parent really is a
                // ReportingPOVLayout.
                if (base.m_Parent is ReportingPOVLayout)
                {
                    media.ReportingPOVLayout = (ReportingPOVLayout) base.m_Parent;
                }
                media.PostInitialize();
                base.AddMemberToCollection(media);
                item = media;
            }
            else
            {
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }
            return item;
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The key is read from the "ID" column returned by IdentificationColumn and passed as
            // text. new Guid(string) throws FormatException if that text is not a GUID string.
            Guid key = new Guid(dr[this.IdentificationColumn()].ToString());
            ReportingPOVLayoutMedia media = base.Root().Factory.CreateReportingPOVLayoutMedia(key, this, base.IsReadOnly);
            // A member that is already valid or checked out keeps its current state and is not
            // overwritten by this row.
            if ((media != null) && (!media.IsValid && !media.IsCheckedout))
            {
                media.Refresh(dr);
            }
            // Any failure in this block is swallowed and the member is returned as it is. For
            // example, a DBNull StampStatus makes Convert.ToInt32 throw, so the member comes back
            // without InitStatus or PostInitialize. A null from the factory also ends here, and
            // null is returned.
            try
            {
                EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
                media.InitStatus(status, false);
                media.PostInitialize();
                return media;
            }
            catch (Exception)
            {
                return media;
            }
        }

        /// <summary>
        /// Returns the typed wrapper, so foreach over this collection yields
        /// ReportingPOVLayoutMedia objects instead of DictionaryEntry items.
        /// </summary>
        public ReportingPOVLayoutMediasEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new ReportingPOVLayoutMediasEnumerator(base.GetEnumerator());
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

        public override string ObjectType()
        {
            return "ReportingPOVLayoutMedia";
        }

        /// <summary>
        /// Builds a parentless, read-only trash view that shares this collection's root and where
        /// clause. Cached trash entries are copied into it first. Only when there are none is the
        /// view refreshed from the store, and the loaded members are written back into this
        /// collection's trashcan for the next call. Errors from that refresh are logged and
        /// swallowed. An empty result returns null, not an empty collection.
        /// </summary>
        public ReportingPOVLayoutMedias RummageTrashcan()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            ReportingPOVLayoutMedias medias = new ReportingPOVLayoutMedias(null, true);
            medias.m_isTrash = true;
            medias.Root(base.Root());
            medias.m_WhereClause = base.m_WhereClause;
            foreach (DictionaryEntry entry in base.m_trashcan)
            {
                ReportingPOVLayoutMedia media = (ReportingPOVLayoutMedia) entry.Value;
                if (media != null)
                {
                    medias.m_diction.Add(media.Identification(), media);
                }
            }
            if (medias.Count == 0)
            {
                try
                {
                    medias.Refresh(true);
                    foreach (DataObjectBase member in medias)
                    {
                        base.m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception exception)
                {
                    Log.LOG.WriteError(exception, new string[0]);
                }
            }
            if (medias.Count == 0)
            {
                return null;
            }
            return medias;
        }

        public ReportingPOVLayoutMedia this[int Index]
        {
            get
            {
                Guid guid;
                int num = -1;
                ReportingPOVLayoutMedia current = null;
                // Without an order list, the index counts positions in enumeration order; for
                // example, Index 2 returns the third member. A negative index or one past the end
                // returns null.
                if (base.m_orderlist == null)
                {
                    ReportingPOVLayoutMediasEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        num++;
                        current = enumerator.Current;
                        if (num == Index)
                        {
                            return current;
                        }
                    }
                    return null;
                }
                // Members that are in the dictionary but missing from the order list are appended
                // at the next free positions. For example, an order list of 3 entries with 5
                // members gains keys 3 and 4.
                if (Index >= base.m_orderlist.Count)
                {
                    foreach (DictionaryEntry entry in base.m_diction)
                    {
                        DataObjectBase objectToAdd = (DataObjectBase) entry.Value;
                        guid = objectToAdd.Identification();
                        if (!base.m_orderlist.ContainsValue(guid))
                        {
                            base.m_orderlist.Add(base.m_orderlist.Count, objectToAdd.Identification());
                        }
                    }
                }
                if (Index >= base.m_orderlist.Count)
                {
                    return null;
                }
                guid = base.m_orderlist[Index];
                return this[guid];
            }
        }

        public ReportingPOVLayoutMedia this[Guid key]
        {
            get
            {
                this.CheckTimeStamp();
                this.OnAccess();
                ReportingPOVLayoutMedia media = (ReportingPOVLayoutMedia) base.m_diction[key];
                // A null lookup result is returned as null unless the root's
                // IndexerThrowsException is set. In that case
                // MemberDoesNotExistOrIsNotAccessibleException is raised instead.
                if ((media == null) && base.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return media;
            }
        }

        public class ReportingPOVLayoutMediasEnumerator
        {
            private IEnumerator baseEnumerator;

            public ReportingPOVLayoutMediasEnumerator(IEnumerator baseEnum)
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

            public ReportingPOVLayoutMedia Current
            {
                get
                {
                    object current = this.baseEnumerator.Current;
                    // Each element from the base enumerator is a DictionaryEntry whose Value is
                    // the member.
                    return (ReportingPOVLayoutMedia) ((DictionaryEntry) current).Value;
                }
            }
        }
    }
}
