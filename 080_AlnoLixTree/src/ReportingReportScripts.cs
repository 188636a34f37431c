/*
 * Holds the ReportingReportScript members of one parent in the inherited dictionary, keyed by
 * Guid, and looks them up by Guid or by position. The Guid lookup and the enumerator first call
 * CheckTimeStamp and OnAccess. CreateMember builds members from database rows through the root's
 * factory. Add builds new members in memory and, when the parent is a ReportingReport, attaches
 * them to it. RummageTrashcan returns deleted members from the m_trashcan cache; when that cache
 * is empty it loads them from the database into the cache.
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

	public class ReportingReportScripts : DataCollectionBase
    {
        #region Construtor

		protected internal ReportingReportScripts(DataObjectBase Parent, Boolean ReadOnly) : base(Parent, ReadOnly)
        {
        }

        #endregion

        #region métodos/propriedades

        /// <summary>
        /// An unknown Guid gives null, or an exception when the root's IndexerThrowsException is
        /// set.
        /// </summary>
        public ReportingReportScript this[Guid key]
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
                    return (ReportingReportScript)obj;
            }

        }

        /// <summary>
        /// With no order list, position follows dictionary enumeration. Otherwise, a request beyond
        /// the list first appends each dictionary member not yet in it, under the next free
        /// position. For example, with three listed and four held, index 3 adds the fourth and
        /// returns it. An index still out of range gives null.
        /// </summary>
        public ReportingReportScript this[Int32 Index] 
        {
            get
            {
                Int32 i = -1;
                ReportingReportScript obj = null;

                if (m_orderlist == null)
                {
                    ReportingReportScriptsEnumerator enumerator = GetEnumerator();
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

                            if (!m_orderlist.ContainsValue(id))
                                m_orderlist.Add(m_orderlist.Count, dob.Identification());
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid ID = m_orderlist[Index];
                        // Resolved through the Guid indexer, which may throw for a missing member.
                        return this[ID];
                    }
                }

                return null;
            }
        }

        public ReportingReportScriptsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return (new ReportingReportScriptsEnumerator(base.GetEnumerator()));
        }


        public ReportingReportScripts RummageTrashcan()
        {

            CheckTimeStamp();
            OnAccess();

            // A separate read-only trash collection that shares this collection's root and where
            // clause, so a refresh reads the same scope.
            ReportingReportScripts list = new ReportingReportScripts(null, true);
            list.m_isTrash = true;

            // Refer to same Root, Access, info
            list.Root(Root());
            list.m_WhereClause = m_WhereClause;

            ReportingReportScript member;

            foreach (DictionaryEntry de in m_trashcan)
            {
                member = (ReportingReportScript)de.Value;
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
                    // Members read from the database are copied into m_trashcan so later calls
                    // skip the query. A load failure is only logged.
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


            // Null rather than an empty collection means there are no deleted scripts.
            if (list.Count == 0)
            {
                return null;
            }

            return list;

        }

        public override String ObjectType()
        {
            return "ReportingReportScript";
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

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold Guid text. Row data is applied only to a member that is
            // neither valid nor checked out, which keeps pending edits.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            ReportingReportScript member = Root().Factory.CreateReportingReportScript(id, this, IsReadOnly);
            if (member != null && !member.IsValid && !member.IsCheckedout)
                member.Refresh(dr);

            // A missing StampStatus column or any other failure here is caught, and the member is
            // returned as built.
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

        public ReportingReportScript Add()
        {
            return Add(Guid.NewGuid());
        }

        /// <summary>
        /// Throws when the collection is read-only, and a null from the factory gives a null
        /// result. The parent link is set only if the owning object is a ReportingReport; otherwise
        /// no link is set here.
        /// </summary>
        public ReportingReportScript Add(Guid id)
        {
            OnAccess();
            ReportingReportScript result = null;

            if (!IsReadOnly)
            {
                ReportingReportScript m = Root().Factory.CreateReportingReportScript(id, this, IsReadOnly);
                if (m != null)
                {
                    m.InitStatus(EObjectStatus.New, true);
                    if (m_Parent is ReportingReport)
                        m.ReportingReport = (ReportingReport)m_Parent;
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

        public class ReportingReportScriptsEnumerator
        {
            ///////
            // Atributos
            ///////

            IEnumerator baseEnumerator;

            #region "Construtores"


            public ReportingReportScriptsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            #endregion

            public Boolean MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Each dictionary entry's value is cast to ReportingReportScript.
            /// </summary>
            public ReportingReportScript Current
            {
                get
                {
                    Object entry = baseEnumerator.Current;
                    return (ReportingReportScript)((DictionaryEntry)entry).Value;
                }
            }


            public void Reset()
            {

                baseEnumerator.Reset();

            }
        }
    }
}
