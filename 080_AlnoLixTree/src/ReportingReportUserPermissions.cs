/*
 * Keeps the user-permission members of one parent in a keyed collection built on
 * DataCollectionBase, with lookup by Guid, lookup by position and typed enumeration. CreateMember
 * builds members from data rows through the root's factory. Add creates new members marked New and
 * links them to a ReportingReport parent. RummageTrashcan gathers deleted members into a separate
 * read-only collection, taking them from m_trashcan or refreshing and then caching them there.
 * Each public read calls CheckTimeStamp and then OnAccess before using the inherited m_diction.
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
    public class ReportingReportUserPermissions : DataCollectionBase
    {
        protected internal  ReportingReportUserPermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// An unknown Guid yields null, or MemberDoesNotExistOrIsNotAccessibleException when the
        /// root's IndexerThrowsException is set.
        /// </summary>
        public ReportingReportUserPermission this[System.Guid key] { 
            get { 
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if(obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ReportingReportUserPermission)obj; 
            } 
        }

        /// <summary>
        /// When m_orderlist is null, counts members during enumeration starting at -1, so Index 0
        /// is the first member; an Index below zero or beyond the count gives null. Otherwise, a
        /// request past the list's end first appends unlisted members with consecutive ordinals: 2
        /// listed of 4 members and Index 3 gives the other two keys 2 and 3. The stored Guid is
        /// then looked up through the Guid indexer.
        /// </summary>
        public ReportingReportUserPermission this[int Index] { get { int i = -1; ReportingReportUserPermission o = null; if (m_orderlist == null) { ReportingReportUserPermissionsEnumerator oEnum = GetEnumerator(); while (oEnum.MoveNext()) { i++; o = oEnum.Current; if (i == Index) { return o; } } } else { if (Index >= m_orderlist.Count) { foreach (DictionaryEntry de in m_diction) { DataObjectBase member = (DataObjectBase)de.Value; System.Guid id = member.Identification(); if (!m_orderlist.ContainsValue(id)) { m_orderlist.Add(m_orderlist.Count, member.Identification()); } } } if (Index < m_orderlist.Count) { System.Guid id = m_orderlist[Index]; return this[id]; } } return null; } }

        public ReportingReportUserPermissionsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // Hands out typed members by wrapping the base enumerator's DictionaryEntry items.
            return new ReportingReportUserPermissionsEnumerator(base.GetEnumerator());
        }

        public ReportingReportUserPermissions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The new collection is parentless and read-only, marked as trash, and uses this root
            // and where clause for any refresh.
            ReportingReportUserPermissions Members = new ReportingReportUserPermissions(null, true);
            Members.m_isTrash = true;
            Members.Root(this.Root());
            Members.m_WhereClause = m_WhereClause;
            // Values from m_trashcan are cast from DictionaryEntry pairs, and null values are left
            // out.
            foreach (object o in m_trashcan)
            {
                ReportingReportUserPermission val = (ReportingReportUserPermission)((DictionaryEntry)o).Value;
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
                    // Members loaded by Refresh(true) are written into m_trashcan by ID, so a
                    // later call finds them without refreshing again.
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
            
            // No deleted members means null is returned, not an empty collection.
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
            return "ReportingObjectUserPermission";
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
            // The "ID" value is parsed as a Guid from its string form; anything unparsable throws
            // before the factory is called.
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
            ReportingReportUserPermission val = Root().Factory.CreateReportingReportUserPermission(id, this, IsReadOnly);
            if(val != null)
            {
                // Row data is applied only when the member is neither valid nor checked out, so an
                // already loaded or checked-out object is not overwritten by the row.
                if (!val.IsValid && !val.IsCheckedout)
                {
                    val.Refresh(dr);
                }
            }
            // Any failure reading or converting StampStatus is swallowed, and the member is then
            // returned without its status set and without PostInitialize.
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

        public ReportingReportUserPermission Add()
        {
            // Creates the member under a newly generated Guid.
            return Add(System.Guid.NewGuid());
        }

        public ReportingReportUserPermission Add(System.Guid id)
        {
            OnAccess();
            ReportingReportUserPermission Obj = null;
            if (!IsReadOnly)
            {
                ReportingReportUserPermission val = Root().Factory.CreateReportingReportUserPermission(id, this, IsReadOnly);
                if (val != null)
                {
                    // Status New is set first, then the parent link, then PostInitialize, and only
                    // then is the member added; a null from the factory leaves the collection
                    // unchanged and returns null.
                    val.InitStatus(EObjectStatus.New, true);
                    // Only a ReportingReport parent is assigned as the back-link; other parents
                    // leave the ReportingReport property untouched.
                    if (m_Parent is AlnoLix.Tree.ReportingReport)
                    {
                        val.ReportingReport = (AlnoLix.Tree.ReportingReport)m_Parent;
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
        /// Typed enumerator that returns the Value of each DictionaryEntry cast to the member type.
        /// </summary>
        public class ReportingReportUserPermissionsEnumerator
        {
            private IEnumerator baseEnumerator;
            public ReportingReportUserPermissionsEnumerator(IEnumerator baseEnum) { this.baseEnumerator = baseEnum; }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public ReportingReportUserPermission Current { get { object current = baseEnumerator.Current; return (ReportingReportUserPermission)((DictionaryEntry)current).Value; } }
            public void Reset() { baseEnumerator.Reset(); }
        }
    }
}
