/*
 * Keeps the cached ReportingBookFolderType members of one parent and lets callers find them by
 * Guid, position, case-insensitive name or enum value. Lookups by Guid and by name, and every
 * enumeration, first call CheckTimeStamp and OnAccess and then read the shared m_diction store.
 * The position indexer can also extend the m_orderlist sequence from that store. CreateMember
 * turns a data row into a member through the root's factory, while Add creates a new member and
 * hands it to AddMemberToCollection. RummageTrashcan builds a separate read-only collection from
 * the m_trashcan entries, and loads it through Refresh when that cache gives nothing.
 */
#region

using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools.Log;

#endregion

namespace AlnoLix.Tree
{
    /// <summary/>
    public class ReportingBookFolderTypes : DataCollectionBase
    {
        /// <summary/>
        protected internal ReportingBookFolderTypes(
            DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// The list entry in the collection for the specified id.
        /// </summary>
        /// <param name="key">The Id for the list to search for.</param>
        public ReportingBookFolderType this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                DataObjectBase i = (DataObjectBase)m_diction[key];

                // A missing key gives null, unless the root's IndexerThrowsException is set; then
                // the caller gets MemberDoesNotExistOrIsNotAccessibleException with the object
                // type and the key.
                if (i == null && Root().IndexerThrowsException)
                {
                    throw (new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key));
                }

                return (ReportingBookFolderType)i;
            }
        }

        /// <summary/>
        public ReportingBookFolderType this[int Index]
        {
            get
            {
                int count;
                count = -1;
                ReportingBookFolderType member = null;

                // Without an order list, the position is counted along the enumerator, so position
                // 0 is the first member it yields; in this branch an index past the end or below
                // zero returns null.
                if (m_orderlist == null)
                {
                    ReportingBookFolderTypesEnumerator enumerator = GetEnumerator();

                    while (enumerator.MoveNext())
                    {
                        count++;
                        member = enumerator.Current;

                        if (count == Index)
                        {
                            return member;
                        }
                    }
                }
                else
                {
                    // When the index lies past the known order, each member not yet listed is
                    // appended in the order m_diction yields it, keyed by the next free position.
                    // Example: three ids listed at 0 to 2, five members and Index 4; the two
                    // unlisted ids get positions 3 and 4, and Index 4 resolves to the second of
                    // them.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)de.Value;
                            Guid id = dob.Identification();

                            if (!m_orderlist.ContainsValue(id))
                            {
                                m_orderlist.Add(m_orderlist.Count, dob.Identification());
                            }
                        }
                    }

                    // The position is turned into its Guid and passed to the Guid indexer, so a
                    // missing member follows the same null-or-throw rule; an index still beyond
                    // the list after the fill returns null.
                    if (Index < m_orderlist.Count)
                    {
                        Guid key = m_orderlist[Index];

                        return this[key];
                    }
                }

                return null;
            }
        }

        /// <summary/>
        public ReportingBookFolderTypesEnumerator GetEnumerator()
        {
            // Name and the position indexer enumerate through here, so they pass these checks too.
            CheckTimeStamp();
            OnAccess();

            // The wrapper only casts each entry of the base enumerator, so it yields the same
            // members in the same order.
            return new ReportingBookFolderTypesEnumerator(base.GetEnumerator());
        }

        /// <summary/>
        public ReportingBookFolderTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash collection has no parent and is read-only, and it is marked as trash; it
            // is given this collection's root and where clause before any refresh runs on it.
            ReportingBookFolderTypes trash = new ReportingBookFolderTypes(null, true);
            trash.m_isTrash = true;
            trash.Root(Root());
            trash.m_WhereClause = this.m_WhereClause;

            foreach (DictionaryEntry de in m_trashcan)
            {
                ReportingBookFolderType dob = (ReportingBookFolderType)de.Value;
                // Null entries in m_trashcan are skipped.
                if (dob != null)
                {
                    trash.m_diction.Add(dob.Identification(), dob);
                }
            }

            // The trash is reloaded with Refresh(true) only when the cache gave nothing, and what
            // it loads is written back into m_trashcan by id, so the next call is served from the
            // cache.
            if (trash.Count == 0)
            {
                try
                {
                    trash.Refresh(true);

                    foreach (DataObjectBase dob in trash)
                    {
                        m_trashcan[dob.Identification()] = dob;
                    }
                }
                catch (Exception e)
                {
                    // A failure here is only logged, and the count check below then decides the
                    // result.
                    AlnoLix.Tools.Log.LOG.WriteError(e);
                }
            }

            // An empty trash comes back as null, not as an empty collection, so callers must test
            // for null.
            if (trash.Count == 0)
            {
                return null;
            }

            return trash;
        }


        /// <summary>
        /// The list entry in the collection for the member with the specified name.
        /// </summary>
        /// <param name="memberName">The name for the list to search for.</param>
        public ReportingBookFolderType this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                // Follows the same null-or-throw rule as the Guid indexer, with the requested name
                // in the exception.
                ReportingBookFolderType tmember = Name(memberName);

                if (tmember == null && Root().IndexerThrowsException)
                {
                    throw (new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName));
                }

                return tmember;
            }
        }

        /// <summary>
        /// Checks for a specific member with the given name
        /// </summary>
        /// <param name="name">The name for the member to search for.</param>
        public bool ContainsName(string name)
        {
            // Follows Name's rules: a null name or no match gives false.
            return !(Name(name) == null);
        }

        /// <summary>
        /// Checks for a specific member with the given name
        /// </summary>
        /// <param name="membername">The name for the member to search for.</param>
        private ReportingBookFolderType Name(string membername)
        {
            // A null name matches nothing instead of throwing.
            if (membername == null)
            {
                return null;
            }

            ReportingBookFolderType member = null;

            ReportingBookFolderTypesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                // Both sides are compared after ToUpper, so "Report" and "REPORT" match; members
                // with a null name are skipped, the first match in enumeration order wins, and
                // each call scans the members one by one.
                if (member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return member;
                }
            }

            return null;
        }
        /// <summary>
        /// The list entry in the collection for the specified id.
        /// </summary>
        /// <param name="enumKey">The Id for the list to search for.</param>
        public ReportingBookFolderType this[EReportingBookFolderType enumKey]
        {
            get
            {
                // GetEnumID maps the enum value to its Guid, and the lookup goes through the Guid
                // indexer, so the timestamp check, the access hook and the throw rule all apply.
                Guid key = ReportingBookFolderType.GetEnumID(enumKey);
                return (this[key]);
            }
        }



        /// <summary/>
        public override String ObjectType()
        {
            // This is the type name carried by the not-found and read-only exceptions.
            return ("ReportingBookFolderType");
        }

        internal override string IdentificationColumn()
        {
            // CreateMember reads each row's id from this column.
            return ("ID");
        }

        internal override bool IsSsoMember()
        {
            return (false);
        }

        internal override bool MultipleParentType()
        {
            return (true);
        }

        internal override bool CheckoutEnabled()
        {
            return (false);
        }




        /// <summary/>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The column value becomes a Guid through its string form, so it must hold text that
            // the Guid constructor accepts.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            ReportingBookFolderType member = Root().Factory.CreateReportingBookFolderType(id, this, IsReadOnly);

            // A member that is already valid or checked out is left as it is; only one that is
            // neither is filled from the row.
            if (member != null && !member.IsValid && !member.IsCheckedout)
            {
                member.Refresh(dr);
            }

            try
            {
                // Members built from rows start with status zero and false, unlike the New status
                // and true that Add uses; any exception from these two calls is swallowed, so the
                // member is still returned.
                EObjectStatus serverStatus = 0;

                member.InitStatus(serverStatus, false);
                member.PostInitialize();
            }
            catch (Exception) { }

            return member;
        }

        /// <summary/>
        public ReportingBookFolderType Add()
        {
            // A new random Guid becomes the id of the new member.
            return Add(Guid.NewGuid());
        }


        /// <summary/>
        public ReportingBookFolderType Add(Guid id)
        {
            OnAccess();

            ReportingBookFolderType newMember = null;

            // A read-only collection throws CollectionIsReadOnlyException instead of adding; if
            // the factory returns null, nothing is added and null is returned.
            if (!IsReadOnly)
            {
                ReportingBookFolderType obj = Root().Factory.CreateReportingBookFolderType(id, this, IsReadOnly);

                if (obj != null)
                {
                    // New marks the member as not yet stored, unlike status zero for
                    // loaded rows.
                    obj.InitStatus(EObjectStatus.New, true);
                    obj.PostInitialize();

                    // The status is set and PostInitialize runs before the member joins the
                    // collection.
                    AddMemberToCollection(obj);

                    newMember = obj;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }

            return newMember;
        }


        /// <summary/>
        public class ReportingBookFolderTypesEnumerator
        {
            /// <summary>
            /// The wrapped enumerator must yield DictionaryEntry items whose Value is a
            /// ReportingBookFolderType, because Current unboxes the entry and casts its value.
            /// </summary>
            System.Collections.IEnumerator baseEnumerator;

            /// <summary/>
            public ReportingBookFolderTypesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary/>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary/>
            public ReportingBookFolderType Current
            {
                get
                {
                    var current = baseEnumerator.Current;
                    return (ReportingBookFolderType)((DictionaryEntry)current).Value;
                }
            }

            /// <summary/>
            public void Reset()
            {
                baseEnumerator.Reset();
            }


        }
    }
}
