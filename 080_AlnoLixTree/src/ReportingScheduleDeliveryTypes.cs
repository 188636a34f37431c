/*
 * Keeps the cached ReportingScheduleDeliveryType members of one parent and finds them by Guid,
 * position, case-insensitive name or enum value. The Guid and name lookups, and every enumeration,
 * start with CheckTimeStamp and OnAccess before reading the shared m_diction store. The position
 * indexer may also extend the m_orderlist sequence from m_diction. Rows become members in
 * CreateMember through the root's factory, and Add creates new members and passes them to
 * AddMemberToCollection. RummageTrashcan returns a separate read-only collection built from
 * m_trashcan, and refreshes it from the data layer when that cache is empty.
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
    public class ReportingScheduleDeliveryTypes : DataCollectionBase
    {
        /// <summary/>
        protected internal ReportingScheduleDeliveryTypes(
            DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// The list entry in the collection for the specified id.
        /// </summary>
        /// <param name="key">The Id for the list to search for.</param>
        public ReportingScheduleDeliveryType this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                DataObjectBase i = (DataObjectBase)m_diction[key];

                // When the key is not found, the result is null unless the root's
                // IndexerThrowsException is set, which raises
                // MemberDoesNotExistOrIsNotAccessibleException with the object type and the key.
                if (i == null && Root().IndexerThrowsException)
                {
                    throw (new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key));
                }

                return (ReportingScheduleDeliveryType)i;
            }
        }

        /// <summary/>
        public ReportingScheduleDeliveryType this[int Index]
        {
            get
            {
                int count;
                count = -1;
                ReportingScheduleDeliveryType member = null;

                // With no order list, the index is matched against a running count along the
                // enumerator, so index 0 is the first member yielded; in this branch a negative or
                // too large index returns null.
                if (m_orderlist == null)
                {
                    ReportingScheduleDeliveryTypesEnumerator enumerator = GetEnumerator();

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
                    // An index beyond the listed order first appends every member not yet in the
                    // list, in the order m_diction yields them, each keyed by the current count.
                    // Example: ids at positions 0 and 1, four members and Index 3; the two
                    // unlisted ids get positions 2 and 3, and Index 3 gives the second of them.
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

                    // The listed Guid goes through the Guid indexer, so the null-or-throw rule
                    // applies; an index still past the list after filling returns null.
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
        public ReportingScheduleDeliveryTypesEnumerator GetEnumerator()
        {
            // Name and the position indexer both enumerate through this method, so these checks
            // run for them as well.
            CheckTimeStamp();
            OnAccess();

            // Each base entry is only cast, so the members and their order are those of the base
            // enumerator.
            return new ReportingScheduleDeliveryTypesEnumerator(base.GetEnumerator());
        }

        /// <summary/>
        public ReportingScheduleDeliveryTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash collection is read-only, has no parent and is marked as trash; it takes
            // this collection's root and where clause before any refresh.
            ReportingScheduleDeliveryTypes trash = new ReportingScheduleDeliveryTypes(null, true);
            trash.m_isTrash = true;
            trash.Root(Root());
            trash.m_WhereClause = this.m_WhereClause;

            foreach (DictionaryEntry de in m_trashcan)
            {
                ReportingScheduleDeliveryType dob = (ReportingScheduleDeliveryType)de.Value;
                // Null values in m_trashcan are left out.
                if (dob != null)
                {
                    trash.m_diction.Add(dob.Identification(), dob);
                }
            }

            // Only an empty cache triggers Refresh(true); the loaded members are then stored back
            // into m_trashcan by id, so later calls can take them from the cache.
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
                    // Errors while reloading are logged and not rethrown; the count check below
                    // decides what is returned.
                    AlnoLix.Tools.Log.LOG.WriteError(e);
                }
            }

            // An empty trash returns null rather than an empty collection, so callers must check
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
        public ReportingScheduleDeliveryType this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                // The same null-or-throw rule as the Guid indexer applies, with the name in the
                // exception.
                ReportingScheduleDeliveryType tmember = Name(memberName);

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
            // A null name or no matching member gives false, as in Name.
            return !(Name(name) == null);
        }

        /// <summary>
        /// Checks for a specific member with the given name
        /// </summary>
        /// <param name="membername">The name for the member to search for.</param>
        private ReportingScheduleDeliveryType Name(string membername)
        {
            // A null name finds nothing instead of throwing.
            if (membername == null)
            {
                return null;
            }

            ReportingScheduleDeliveryType member = null;

            ReportingScheduleDeliveryTypesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                // Both names are upper-cased before comparing, so "Mail" and "MAIL" match; members
                // without a name are skipped, and the first match in enumeration order is returned
                // after a linear scan.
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
        public ReportingScheduleDeliveryType this[EReportingScheduleDeliveryType enumKey]
        {
            get
            {
                // GetEnumID turns the enum value into its Guid, and the Guid indexer does the
                // lookup, so its checks and throw rule apply.
                Guid key = ReportingScheduleDeliveryType.GetEnumID(enumKey);
                return (this[key]);
            }
        }



        /// <summary/>
        public override String ObjectType()
        {
            // The not-found and read-only exceptions carry this type name.
            return ("ReportingScheduleDeliveryType");
        }

        internal override string IdentificationColumn()
        {
            // CreateMember takes each row's id from this column.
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
            // The id is parsed from the column's string form, so the column must hold text that
            // the Guid constructor accepts.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            ReportingScheduleDeliveryType member = Root().Factory.CreateReportingScheduleDeliveryType(id, this, IsReadOnly);

            // Only a member that is neither valid nor checked out is filled from the row; any
            // other is left as it is.
            if (member != null && !member.IsValid && !member.IsCheckedout)
            {
                member.Refresh(dr);
            }

            try
            {
                // Loaded members get status zero with false, unlike New with true in Add;
                // exceptions from these two calls are swallowed, so the member is returned anyway.
                EObjectStatus serverStatus = 0;

                member.InitStatus(serverStatus, false);
                member.PostInitialize();
            }
            catch (Exception) { }

            return member;
        }

        /// <summary/>
        public ReportingScheduleDeliveryType Add()
        {
            // The new member's id is a freshly generated random Guid.
            return Add(Guid.NewGuid());
        }


        /// <summary/>
        public ReportingScheduleDeliveryType Add(Guid id)
        {
            OnAccess();

            ReportingScheduleDeliveryType newMember = null;

            // A read-only collection throws CollectionIsReadOnlyException; a null from the factory
            // means nothing is added and null is returned.
            if (!IsReadOnly)
            {
                ReportingScheduleDeliveryType obj = Root().Factory.CreateReportingScheduleDeliveryType(id, this, IsReadOnly);

                if (obj != null)
                {
                    // New marks the member as not yet stored.
                    obj.InitStatus(EObjectStatus.New, true);
                    obj.PostInitialize();

                    // The member gets its status and runs PostInitialize before it is added to the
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
        public class ReportingScheduleDeliveryTypesEnumerator
        {
            /// <summary>
            /// The base enumerator must yield DictionaryEntry items whose Value is a
            /// ReportingScheduleDeliveryType, since Current unboxes and casts it.
            /// </summary>
            System.Collections.IEnumerator baseEnumerator;

            /// <summary/>
            public ReportingScheduleDeliveryTypesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary/>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary/>
            public ReportingScheduleDeliveryType Current
            {
                get
                {
                    var current = baseEnumerator.Current;
                    return (ReportingScheduleDeliveryType)((DictionaryEntry)current).Value;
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
