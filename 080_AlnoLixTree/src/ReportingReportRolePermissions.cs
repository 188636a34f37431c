/*
 * Keeps the role-permission members of one parent in a keyed collection built on
 * DataCollectionBase. It offers lookup by Guid, lookup by position and typed enumeration. Members
 * arrive in two ways: CreateMember turns a data row into a factory-made object, and Add makes a
 * new member marked New and links it to a ReportingReport parent. RummageTrashcan returns deleted
 * members as a separate read-only collection, read from m_trashcan or, when that is empty,
 * refreshed and then cached back into m_trashcan. Public reads call CheckTimeStamp and then
 * OnAccess before touching the inherited m_diction.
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
    public class ReportingReportRolePermissions : DataCollectionBase
    {
        protected internal  ReportingReportRolePermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Returns null for an unknown Guid, unless the root's IndexerThrowsException is set; in
        /// that case it throws MemberDoesNotExistOrIsNotAccessibleException instead.
        /// </summary>
        public ReportingReportRolePermission this[System.Guid key] { 
            get { 
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if(obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ReportingReportRolePermission)obj; 
            } 
        }

        /// <summary>
        /// Without m_orderlist, walks the enumerator counting from -1, so Index 2 returns the third
        /// member and a negative or too large Index returns null. With m_orderlist, an Index past
        /// its end first appends every unlisted member under the next ordinal. For example, with 3
        /// listed of 5 members, Index 4 gives the other two the keys 3 and 4. The Guid found is
        /// then resolved through the Guid indexer, so its timestamp check and throw rule apply.
        /// </summary>
        public ReportingReportRolePermission this[int Index] { get { int i = -1; ReportingReportRolePermission o = null; if (m_orderlist == null) { ReportingReportRolePermissionsEnumerator oEnum = GetEnumerator(); while (oEnum.MoveNext()) { i++; o = oEnum.Current; if (i == Index) { return o; } } } else { if (Index >= m_orderlist.Count) { foreach (DictionaryEntry de in m_diction) { DataObjectBase member = (DataObjectBase)de.Value; System.Guid id = member.Identification(); if (!m_orderlist.ContainsValue(id)) { m_orderlist.Add(m_orderlist.Count, member.Identification()); } } } if (Index < m_orderlist.Count) { System.Guid id = m_orderlist[Index]; return this[id]; } } return null; } }

        public ReportingReportRolePermissionsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // Wraps the base enumerator so callers get typed members instead of DictionaryEntry
            // pairs.
            return new ReportingReportRolePermissionsEnumerator(base.GetEnumerator());
        }

        public ReportingReportRolePermissions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash view has no parent and is read-only, but it shares this root and where
            // clause, so its Refresh runs under the same root and filter.
            ReportingReportRolePermissions Members = new ReportingReportRolePermissions(null, true);
            Members.m_isTrash = true;
            Members.Root(this.Root());
            Members.m_WhereClause = m_WhereClause;
            // Entries in m_trashcan are DictionaryEntry pairs, and null values are skipped.
            foreach (object o in m_trashcan)
            {
                ReportingReportRolePermission val = (ReportingReportRolePermission)((DictionaryEntry)o).Value;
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
                    // Whatever Refresh(true) loads is stored into m_trashcan under its ID, so the
                    // next call is served from there.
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
            
            // An empty result comes back as null, not as an empty collection, so callers must
            // check for null.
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
            return "ReportingObjectRolePermission";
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
            // The "ID" column is read as text and parsed as a Guid; a value that is not a Guid
            // makes the constructor throw before any object is made.
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
            ReportingReportRolePermission val = Root().Factory.CreateReportingReportRolePermission(id, this, IsReadOnly);
            if(val != null)
            {
                // The row is applied only to a member that is neither valid nor checked out, so an
                // object the factory hands back already loaded or checked out keeps its current
                // values.
                if (!val.IsValid && !val.IsCheckedout)
                {
                    val.Refresh(dr);
                }
            }
            // A missing column or a DBNull StampStatus makes the lookup or Convert throw. The
            // catch swallows this, so the member is returned without InitStatus and
            // PostInitialize.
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

        public ReportingReportRolePermission Add()
        {
            // Uses a fresh Guid, so each call creates a member under a new key.
            return Add(System.Guid.NewGuid());
        }

        public ReportingReportRolePermission Add(System.Guid id)
        {
            OnAccess();
            ReportingReportRolePermission Obj = null;
            if (!IsReadOnly)
            {
                ReportingReportRolePermission val = Root().Factory.CreateReportingReportRolePermission(id, this, IsReadOnly);
                if (val != null)
                {
                    // The member is marked New before PostInitialize and before it joins the
                    // collection; a factory that returns null makes Add return null without adding
                    // anything.
                    val.InitStatus(EObjectStatus.New, true);
                    // The back-link is set only under a ReportingReport parent; otherwise the
                    // ReportingReport property stays as the factory left it.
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
        /// Non-generic enumerator that casts each DictionaryEntry value to the member type; Reset
        /// goes straight to the base enumerator.
        /// </summary>
        public class ReportingReportRolePermissionsEnumerator
        {
            private IEnumerator baseEnumerator;
            public ReportingReportRolePermissionsEnumerator(IEnumerator baseEnum) { this.baseEnumerator = baseEnum; }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public ReportingReportRolePermission Current { get { object current = baseEnumerator.Current; return (ReportingReportRolePermission)((DictionaryEntry)current).Value; } }
            public void Reset() { baseEnumerator.Reset(); }
        }
    }
}
