/*
 * Provides a typed collection of ProjectRolePermission objects, keyed by GUID in the base class's
 * dictionary. Reads by GUID or position call CheckTimeStamp and OnAccess first. Rows become
 * members through CreateMember, which refreshes each one and sets its status from the StampStatus
 * column. Add creates a member marked new and, under a ProjectRole parent, links it to that role.
 * RummageTrashcan builds a read-only collection of trashed members, loading them on demand.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

using AlnoLix.Tools;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tree;
using AlnoLix.Tree.Query;

namespace AlnoLix.Tree
{
    public class ProjectRolePermissions : DataCollectionBase
    {
        #region constructor

        protected internal ProjectRolePermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
        {
            
        }

        #endregion

        #region Public Interface

        /// <summary>
        /// Returns the member with the specified GUID.
        /// </summary>
        public ProjectRolePermission this[System.Guid key]
        {
            get
            {
                this.CheckTimeStamp();
                OnAccess();
                // A missing key yields null unless the root is set to throw from indexers.
                object obj = m_diction[key];
                if (obj == null && Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (ProjectRolePermission)obj;
            }
        }

        /// <summary>
        /// Returns the member at the specified position within the collection.
        /// </summary>
        /// <remarks>
        /// Note that positions within collections can change at any time (in multi-user environments).
        /// However, this indexer is convenient for enumerating a collection without using foreach.
        /// </remarks>
        public ProjectRolePermission this[int Index]
        {
            get
            {
                int pos = -1;
                ProjectRolePermission mem = null;
                // Without an order list, the position follows dictionary enumeration order, and an
                // index outside the members returns null.
                if (m_orderlist == null)
                {
                    ProjectRolePermissions.ProjectRolePermissionsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        pos++;
                        mem = enumerator.Current;
                        if (pos == Index)
                            return mem;
                    }
                }
                else
                {
                    // Past the end of the list, members not yet listed are appended at positions
                    // Count, Count+1 and so on. Example: a list of 2 over 4 members, asked for 3,
                    // gains positions 2 and 3.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)entry.Value;
                            Guid ID = dob.Identification();
                            if (!m_orderlist.ContainsValue(ID))
                                m_orderlist.Add(m_orderlist.Count, dob.Identification());
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid guid = m_orderlist[Index];
                        return this[guid];
                    }
                }
                return null;
            }
        }

        public ProjectRolePermissionsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            return new ProjectRolePermissionsEnumerator(base.GetEnumerator());
        }

        public ProjectRolePermissions RummageTrashcan()
        {
            this.CheckTimeStamp();
            this.OnAccess();
            // The trash collection is read-only and marked as trash, and it shares this
            // collection's root and where clause.
            ProjectRolePermissions retcol = new ProjectRolePermissions(null, true);
            retcol.m_isTrash = true;
            retcol.Root(this.Root());
            retcol.m_WhereClause = m_WhereClause;
            foreach (object x in m_trashcan)
            {
                ProjectRolePermission tmp = (ProjectRolePermission)((DictionaryEntry)x).Value;
                if (tmp != null)
                    retcol.m_diction.Add(tmp.Identification(), tmp);
            }
            // When no cached trash exists, it is loaded from the data layer and stored back in the
            // trash store. Errors are logged, and the result stays empty.
            if (retcol.Count == 0)
            {
                try
                {
                    retcol.Refresh(true);
                    foreach (DataObjectBase member in retcol)
                        m_trashcan[member.Identification()] = member;
                }
                catch (Exception e)
                {
                    Log.LOG.WriteError(e);
                }
            }
            // An empty trash gives null rather than an empty collection.
            if (retcol.Count == 0)
                return null;
            return retcol;
        }

        #endregion

        #region internal

        public override string ObjectType()
        {
            // The reported type string differs from the class name, and it is what the read-only
            // and missing-member exceptions carry.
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
            // new Guid throws FormatException when the ID column does not hold a valid GUID.
            System.Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            ProjectRolePermission retval = Root().Factory.CreateProjectRolePermission(ID, this, IsReadOnly);
            // A member already valid or checked out keeps its state, and is not overwritten from
            // the row.
            if ((retval != null) && !(retval.IsValid) && !(retval.IsCheckedout))
                retval.Refresh(dr);
            if (retval != null)
            {
                try
                {
                    // A missing or non-numeric StampStatus column is caught and ignored, and
                    // PostInitialize is then skipped.
                    EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                    retval.InitStatus(status, false);
                    retval.PostInitialize();
                }
                catch (Exception e)
                {
                    e.ToString();
                }
            }
            return retval;
        }

        public ProjectRolePermission Add()
        {
            return Add(Guid.NewGuid());
        }

        public ProjectRolePermission Add(Guid id)
        {
            this.OnAccess();
            ProjectRolePermission retval = null;
            // A read-only collection throws instead of creating a member.
            if (!IsReadOnly)
            {
                ProjectRolePermission newObj = Root().Factory.CreateProjectRolePermission(id, this, IsReadOnly);
                if (newObj != null)
                {
                    newObj.InitStatus(EObjectStatus.New, true);
                    // The role link is set before PostInitialize; under any other parent type, the
                    // new permission has no role assigned.
                    if (m_Parent is ProjectRole)      
                        newObj.ProjectRole = (ProjectRole)m_Parent;
                    newObj.PostInitialize();
                    AddMemberToCollection(newObj);
                    retval = newObj;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return retval;
        }
        #endregion

        #region Enumerator
        /// <summary>
        /// Wraps the dictionary enumerator so Current yields the stored permission instead of a
        /// DictionaryEntry.
        /// </summary>
        public class ProjectRolePermissionsEnumerator
        {
            public ProjectRolePermissionsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ProjectRolePermission Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (ProjectRolePermission)((DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
            private IEnumerator baseEnumerator;

        }
        #endregion
    }
}
