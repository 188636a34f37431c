/*
 * Holds the ReportingPOVLayout members of one Reporting parent, keyed by Guid in the inherited
 * dictionary, and looks them up by Guid, by position or by case-insensitive name. The Guid and
 * name lookups and the enumerator first call CheckTimeStamp and OnAccess, and the positional
 * indexer reaches members through them. CreateMember turns a database row into a member through
 * the root's factory. Add builds a new member in memory and links it to the parent's
 * identification. RummageTrashcan returns deleted members from the m_trashcan cache; when that
 * cache is empty it loads them from the database and fills the cache for the next call.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ApplicationCommon;
using AlnoLix.Tools;
using AlnoLix.Tree;
using AlnoLix.LogAPI;

namespace AlnoLix.Tree
{

	public class ReportingPOVLayouts : DataCollectionBase
    {
        #region Construtor

		protected internal ReportingPOVLayouts(DataObjectBase Parent, Boolean ReadOnly) : base(Parent, ReadOnly)
        {
        }

        #endregion

        #region métodos/propriedades

        /// <summary>
        /// Returns null for an unknown Guid, unless the root's IndexerThrowsException is set, in
        /// which case it throws.
        /// </summary>
        public ReportingPOVLayout this[Guid key]
        {

            get
            {
                CheckTimeStamp();
                OnAccess();
                Object obj = m_diction[key];
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                else
                    return (ReportingPOVLayout)obj;
            }

        }

        /// <summary>
        /// Without an order list, position follows the dictionary's enumeration order. With one, a
        /// request past its end first appends each dictionary member not yet listed, keyed by the
        /// next free position. For example, with two listed and three held, asking for 2 adds the
        /// third under key 2 and returns it. An index still out of range returns null.
        /// </summary>
        public ReportingPOVLayout this[Int32 Index] 
        {
            get
            {
                Int32 i = -1;
                ReportingPOVLayout obj = null;

                if (m_orderlist == null)
                {
                    ReportingPOVLayoutsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        i++;
                        obj = enumerator.Current;
                        if (i == Index)
                            return obj;
                    }
                }
                else
                {
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)de.Value;
                            Guid id = dob.Identification();

                            // ContainsValue keeps a member from being listed twice.
                            if (!m_orderlist.ContainsValue(id))
                                m_orderlist.Add(m_orderlist.Count, dob.Identification());
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid ID = m_orderlist[Index];
                        // Resolved through the Guid indexer, so a missing member can throw instead
                        // of returning null.
                        return this[ID];
                    }
                }

                return null;
            }
        }

        public ReportingPOVLayoutsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // Wraps the base enumerator so callers get typed members instead of DictionaryEntry
            // pairs.
            return (new ReportingPOVLayoutsEnumerator(base.GetEnumerator()));
        }


        public ReportingPOVLayouts RummageTrashcan()
        {

            CheckTimeStamp();
            OnAccess();

            // The result is a separate read-only collection flagged as trash. It shares this
            // collection's root and where clause, so a database refresh selects the same scope.
            ReportingPOVLayouts list = new ReportingPOVLayouts(null, true);
            list.m_isTrash = true;

            // Refer to same Root, Access, info
            list.Root(Root());
            list.m_WhereClause = m_WhereClause;

            ReportingPOVLayout member;

            // Null entries in the trash cache are skipped.
            foreach (DictionaryEntry de in m_trashcan)
            {
                member = (ReportingPOVLayout)de.Value;
                if (member != null)
                {
                    list.m_diction.Add(member.Identification(), member);
                }

            }

            if (list.Count == 0)
            {
                // The cache is empty. Go to the Database
                try
                {
                    // The loaded members are copied into m_trashcan so the next call is served
                    // from the cache. A load failure is only logged and leaves the trash empty.
                    list.Refresh(true);

                    // Copy to the main trashcan
                    foreach (DataObjectBase dob in list)
                    {
                        m_trashcan[dob.Identification()] = dob;
                    }
                }
                catch (Exception e)
                {
                    Log.LOG.WriteError(e);
                }
            }


            // Callers get null, not an empty collection, when there are no deleted members.
            if (list.Count == 0)
            {
                return null;
            }

            return list;

        }

        /// <summary>
        /// Uses the same lookup as Name; a miss throws only when the root's IndexerThrowsException
        /// is set.
        /// </summary>
        public ReportingPOVLayout this[String memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                ReportingPOVLayout member = Name(memberName);
                if (member == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                else
                    return member;
            }
        }

        public Boolean ContainsName(String name)
        {
            return (!(Name(name) == null));
        }

        /// <summary>
        /// Scans in enumeration order and compares upper-cased names, so "Main" and "MAIN" match.
        /// The first match wins, and members with a null name are skipped. A null argument returns
        /// null without scanning.
        /// </summary>
        ReportingPOVLayout Name(String membername)
        {
            if (membername == null)
                return null;

            ReportingPOVLayout member = null;
            ReportingPOVLayoutsEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                if (member != null && member.Name != null &&
                    member.Name.ToUpper().Equals(membername.ToUpper()))
                    return member;
            }

            return null;
        }

        public override String ObjectType()
        {
            return "ReportingPOVLayout";
        }


        internal override String IdentificationColumn()
        {
            return "ID";
        }

        internal override Boolean IsSsoMember()
        {
            return false;
        }

        internal override Boolean MultipleParentType()
        {
            return true;
        }

        internal override Boolean CheckoutEnabled()
        {
            return true;
        }

        internal Reporting Parent { get { return (Reporting)m_Parent; } }

        /// <summary>
        /// The ID column's text must parse as a Guid, or the Guid constructor throws. Row values
        /// are copied only into a member that is neither valid nor checked out, so local edits on a
        /// checked-out member survive a reload.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            ReportingPOVLayout member = Root().Factory.CreateReportingPOVLayout(id, this, IsReadOnly);
            if (member != null && !member.IsValid && !member.IsCheckedout)
                member.Refresh(dr);

            // Any exception while reading StampStatus or setting the status is caught, including a
            // missing column, and the member is returned without that step.
            try
            {
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                member.InitStatus(status, false);
                member.PostInitialize();
            }
            catch (Exception)
            {

            }

            return member;
        }

        public ReportingPOVLayout Add()
        {
            return Add(Guid.NewGuid());
        }

        /// <summary>
        /// A read-only collection throws instead of adding, and a null from the factory gives a
        /// null result. The new member is marked New and its IDReporting is set to the parent's
        /// identification before it joins the collection.
        /// </summary>
        public ReportingPOVLayout Add(Guid id)
        {
            OnAccess();
            ReportingPOVLayout result = null;

            if (!IsReadOnly)
            {
                ReportingPOVLayout m = Root().Factory.CreateReportingPOVLayout(id, this, IsReadOnly);
                if (m != null)
                {
                    m.InitStatus(EObjectStatus.New, true);
                    m.IDReporting = m_Parent.Identification();
                    m.PostInitialize();
                    AddMemberToCollection(m);

                    result = m;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }

            return result;
        }

        #endregion

        public class ReportingPOVLayoutsEnumerator
        {
            ///////
            // Atributos
            ///////

            IEnumerator baseEnumerator;

            #region "Construtores"


            public ReportingPOVLayoutsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            #endregion

            public Boolean MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ReportingPOVLayout Current
            {
                get
                {
                    Object entry = baseEnumerator.Current;
                    return (ReportingPOVLayout)((DictionaryEntry)entry).Value;
                }
            }


            public void Reset()
            {

                baseEnumerator.Reset();

            }
        }
    }
}
