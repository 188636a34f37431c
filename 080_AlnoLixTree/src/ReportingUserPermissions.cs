/*
 * Keeps the user-permission members of one parent in a keyed collection built on
 * DataCollectionBase, with lookup by Guid, lookup by position and typed enumeration. CreateMember
 * makes members from data rows through the root's factory. Add makes new members marked New and
 * links them to a Reporting parent. RummageTrashcan builds a read-only collection of deleted
 * members from m_trashcan, or refreshes and then caches them there. Every public read calls
 * CheckTimeStamp and then OnAccess first.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools.Log;
using AlnoLix.Tools.ExtractorTransformer;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ReportingUserPermissions : DataCollectionBase
    {
        protected internal  ReportingUserPermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Returns null for a missing Guid unless IndexerThrowsException on the root is set, which
        /// throws MemberDoesNotExistOrIsNotAccessibleException instead.
        /// </summary>
        public ReportingUserPermission this[System.Guid key] { 
            get { 
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if(obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ReportingUserPermission)obj; 
            } 
        }

        /// <summary>
        /// Without m_orderlist, counts from -1 while enumerating, so Index 0 is the first member
        /// and out-of-range values return null. With m_orderlist, an Index at or past its count
        /// appends unlisted members under consecutive ordinals first, and the stored Guid is
        /// resolved through the Guid indexer.
        /// </summary>
        public ReportingUserPermission this[int Index] { get { int i = -1; ReportingUserPermission o = null; if (m_orderlist == null) { ReportingUserPermissionsEnumerator oEnum = GetEnumerator(); while (oEnum.MoveNext()) { i++; o = oEnum.Current; if (i == Index) { return o; } } } else { if (Index >= m_orderlist.Count) { foreach (DictionaryEntry de in m_diction) { DataObjectBase member = (DataObjectBase)de.Value; System.Guid id = member.Identification(); if (!m_orderlist.ContainsValue(id)) { m_orderlist.Add(m_orderlist.Count, member.Identification()); } } } if (Index < m_orderlist.Count) { System.Guid id = m_orderlist[Index]; return this[id]; } } return null; } }

        public ReportingUserPermissionsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // Gives callers typed members in place of DictionaryEntry pairs.
            return new ReportingUserPermissionsEnumerator(base.GetEnumerator());
        }

        public ReportingUserPermissions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // Parentless, read-only trash collection using this root and where clause.
            ReportingUserPermissions Members = new ReportingUserPermissions(null, true);
            Members.m_isTrash = true;
            Members.Root(this.Root());
            Members.m_WhereClause = m_WhereClause;
            // Copies the non-null values of the m_trashcan pairs by ID.
            foreach (object o in m_trashcan)
            {
                ReportingUserPermission val = (ReportingUserPermission)((DictionaryEntry)o).Value;
                if (val != null)
                {
                    Members.m_diction.Add(val.Identification(), val);
                }
            }
            // if no trashcan, refresh from database
            if (Members.Count == 0)
            {
                try
                {
                    // Loaded members are cached in m_trashcan so later calls skip the refresh.
                    Members.Refresh(true);
                    foreach (DataObjectBase member in Members)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch(Exception ex)
                {
                    // valid, if no results
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            
            // An empty trash returns null, not an empty collection.
            if (Members.Count == 0)
            {
                return null;
            }
            else
            {
                return Members;
            }
        }  

        public override string ObjectType()
        {
            return "ProjectOrModelUserPermission";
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

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The "ID" text must parse as a Guid, or the constructor throws.
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
            ReportingUserPermission val = Root().Factory.CreateReportingUserPermission(id, this, IsReadOnly);
            if(val != null)
            {
                // The row fills only members that are neither valid nor checked out.
                if (!val.IsValid && !val.IsCheckedout)
                {
                    val.Refresh(dr);
                }
            }
            // A failed StampStatus read or conversion is swallowed, leaving status and
            // PostInitialize unapplied.
            try
            {    
                EObjectStatus stat = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                val.InitStatus(stat, false);
                val.PostInitialize();
            }
            catch(Exception)
            {
                // valid exceptions
            }
            return val;
        }

        public ReportingUserPermission Add()
        {
            // Each call keys its new member by a new Guid.
            return Add(System.Guid.NewGuid());
        }

        public ReportingUserPermission Add(System.Guid id)
        {
            OnAccess();
            ReportingUserPermission Obj = null;
            if (!IsReadOnly)
            {
                ReportingUserPermission val = Root().Factory.CreateReportingUserPermission(id, this, IsReadOnly);
                if (val != null)
                {
                    // New status comes before the link, PostInitialize and insertion; a null from
                    // the factory returns null.
                    val.InitStatus(EObjectStatus.New, true);
                    // The back-link is set only when the parent is a Reporting object.
                    if (m_Parent is AlnoLix.Tree.Reporting)
                    {
                        val.Reporting = (AlnoLix.Tree.Reporting)m_Parent;
                    }
                    val.PostInitialize();
                    AddMemberToCollection(val);
                    Obj = val;
                }
            }
            else
            {
                throw new AlnoLix.Tree.CollectionIsReadOnlyException(ObjectType());
            }
            return Obj;
        }

        /// <summary>
        /// Typed enumerator casting each DictionaryEntry value to the member type.
        /// </summary>
        public class ReportingUserPermissionsEnumerator
        {
            private IEnumerator baseEnumerator;
            public ReportingUserPermissionsEnumerator(IEnumerator baseEnum) { this.baseEnumerator = baseEnum; }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public ReportingUserPermission Current { get { object current = baseEnumerator.Current; return (ReportingUserPermission)((DictionaryEntry)current).Value; } }
            public void Reset() { baseEnumerator.Reset(); }
        }
    }
}
