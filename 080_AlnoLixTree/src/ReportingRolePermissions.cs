/*
 * Keeps the role-permission members of one parent in a keyed collection built on
 * DataCollectionBase, with lookup by Guid, lookup by position and typed enumeration. Data rows
 * become members through CreateMember and the root's factory. Add creates a member marked New and
 * links it to a ReportingRole parent. RummageTrashcan returns deleted members as a read-only
 * collection, taken from m_trashcan or refreshed and then cached there. Public reads call
 * CheckTimeStamp and then OnAccess before touching the inherited m_diction.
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
    public class ReportingRolePermissions : DataCollectionBase
    {
        protected internal  ReportingRolePermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// A missing key returns null, or throws MemberDoesNotExistOrIsNotAccessibleException when
        /// the root's IndexerThrowsException is set.
        /// </summary>
        public ReportingRolePermission this[System.Guid key] { 
            get { 
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if(obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ReportingRolePermission)obj; 
            } 
        }

        /// <summary>
        /// With no m_orderlist, enumerates from a counter of -1, so Index 1 is the second member
        /// and an out-of-range Index returns null. With m_orderlist, an Index at or past its count
        /// first appends each unlisted member under the next ordinal; for example, 1 listed of 3
        /// members and Index 2 gives the others keys 1 and 2. The chosen Guid then goes through the
        /// Guid indexer.
        /// </summary>
        public ReportingRolePermission this[int Index] { get { int i = -1; ReportingRolePermission o = null; if (m_orderlist == null) { ReportingRolePermissionsEnumerator oEnum = GetEnumerator(); while (oEnum.MoveNext()) { i++; o = oEnum.Current; if (i == Index) { return o; } } } else { if (Index >= m_orderlist.Count) { foreach (DictionaryEntry de in m_diction) { DataObjectBase member = (DataObjectBase)de.Value; System.Guid id = member.Identification(); if (!m_orderlist.ContainsValue(id)) { m_orderlist.Add(m_orderlist.Count, member.Identification()); } } } if (Index < m_orderlist.Count) { System.Guid id = m_orderlist[Index]; return this[id]; } } return null; } }

        public ReportingRolePermissionsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            // Converts the base enumerator's DictionaryEntry items into typed members.
            return new ReportingRolePermissionsEnumerator(base.GetEnumerator());
        }

        public ReportingRolePermissions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // Trash view without a parent, read-only, sharing this root and where clause for its
            // refresh.
            ReportingRolePermissions Members = new ReportingRolePermissions(null, true);
            Members.m_isTrash = true;
            Members.Root(this.Root());
            Members.m_WhereClause = m_WhereClause;
            // Non-null values of the m_trashcan pairs are copied in by their IDs.
            foreach (object o in m_trashcan)
            {
                ReportingRolePermission val = (ReportingRolePermission)((DictionaryEntry)o).Value;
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
                    // Each member Refresh(true) loads is cached in m_trashcan by ID for later
                    // calls.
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
            
            // Callers get null, not an empty collection, when nothing is in the trash.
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
            return "ProjectOrModelRolePermission";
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
            // The "ID" column must hold Guid text; otherwise parsing throws before the factory
            // runs.
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
            ReportingRolePermission val = Root().Factory.CreateReportingRolePermission(id, this, IsReadOnly);
            if(val != null)
            {
                // Only a member that is not yet valid and not checked out is filled from the row,
                // so a checked-out or already valid object keeps its state.
                if (!val.IsValid && !val.IsCheckedout)
                {
                    val.Refresh(dr);
                }
            }
            // Errors from the StampStatus read or conversion are swallowed, which returns the
            // member without InitStatus and PostInitialize.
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

        public ReportingRolePermission Add()
        {
            // A fresh Guid keys each new member.
            return Add(System.Guid.NewGuid());
        }

        public ReportingRolePermission Add(System.Guid id)
        {
            OnAccess();
            ReportingRolePermission Obj = null;
            if (!IsReadOnly)
            {
                ReportingRolePermission val = Root().Factory.CreateReportingRolePermission(id, this, IsReadOnly);
                if (val != null)
                {
                    // Marked New before linking, PostInitialize and insertion; a factory returning
                    // null yields null and no change.
                    val.InitStatus(EObjectStatus.New, true);
                    // The back-link is set only when the parent is a ReportingRole.
                    if (m_Parent is AlnoLix.Tree.ReportingRole)
                    {
                        val.ReportingRole = (AlnoLix.Tree.ReportingRole)m_Parent;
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
        /// Typed enumerator over the base enumerator's DictionaryEntry values.
        /// </summary>
        public class ReportingRolePermissionsEnumerator
        {
            private IEnumerator baseEnumerator;
            public ReportingRolePermissionsEnumerator(IEnumerator baseEnum) { this.baseEnumerator = baseEnum; }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public ReportingRolePermission Current { get { object current = baseEnumerator.Current; return (ReportingRolePermission)((DictionaryEntry)current).Value; } }
            public void Reset() { baseEnumerator.Reset(); }
        }
    }
}
