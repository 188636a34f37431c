/*
 * Holds the ProjectContent objects under a Project parent, on top of DataCollectionBase's
 * m_diction keyed by Guid. Members can be looked up by Guid, by position, or by a case-insensitive
 * name. Position lookups either walk the enumerator or use m_orderlist, extending it with members
 * not yet listed. CreateMember turns a database row into a member through the root factory and
 * applies its stored status. Add creates a new member linked to the project's ID. RummageTrashcan
 * returns a read-only trash collection from cached deleted members or, failing that, from a
 * refresh.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;

namespace AlnoLix.Tree
{
    public class ProjectContents : DataCollectionBase
    {
        protected internal ProjectContents(DataObjectBase Parent, bool ReadOnly) :
            base(Parent, ReadOnly)
        {
        }

        public ProjectContent this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                Object obj = m_diction[key];
                // When the lookup yields null and the root's IndexerThrowsException is false, null
                // is returned instead of an exception.
                if ((obj == null) && (Root().IndexerThrowsException))
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return ((ProjectContent)obj);
            }
        }

        public ProjectContent this[int Index]
        {
            get
            {
                int counter = -1;
                ProjectContent Obj = null;
                // Without an order list, positions follow enumeration order, and a negative or too
                // large Index falls through to null.
                if (m_orderlist == null)
                {
                    ProjectContentsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        counter = counter + 1;
                        Obj = enumerator.Current;
                        if (counter == Index)
                        {
                            return Obj;
                        }
                    }
                }
                else
                {
                    // When Index lies past the known order, every member not yet listed is
                    // appended with the current count as its position. Example: with 0→A, 1→B and
                    // members A, B, C, Index 2 appends 2→C and returns C.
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
                    if (Index < m_orderlist.Count)
                    {
                        Guid key = m_orderlist[Index];
                        // Goes through the Guid indexer, so its checks and the
                        // IndexerThrowsException rule apply to the listed ID.
                        return (this[key]);
                    }
                }
                return null;
            }
        }

        public ProjectContentsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ProjectContentsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Builds a read-only, parentless trash collection sharing this root and where clause,
        /// filled from m_trashcan. If that is empty, it refreshes from storage and caches the
        /// results back into m_trashcan. A failed refresh is only logged. An empty result gives
        /// null.
        /// </summary>
        public ProjectContents RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            ProjectContents objects = new ProjectContents(null, true);
            objects.m_isTrash = true;
            objects.Root(Root());
            objects.m_WhereClause = m_WhereClause;
            ProjectContent Obj;
            foreach (object a in m_trashcan)
            {
                Obj = (ProjectContent)((DictionaryEntry)a).Value;
                if (Obj != null)
                {
                    objects.m_diction.Add(Obj.Identification(), Obj);
                }
            }
            if (objects.Count == 0)
            {
                try
                {
                    objects.Refresh(true);
                    foreach (DataObjectBase member in objects)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception ex)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            if (objects.Count == 0)
            {
                return null;
            }
            else
            {
                return objects;
            }
        }

        /// <summary>
        /// A name with no match gives null unless IndexerThrowsException is set, in which case
        /// MemberDoesNotExistOrIsNotAccessibleException is thrown.
        /// </summary>
        public ProjectContent this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                ProjectContent Obj = Name(memberName);
                if ((Obj == null) && (Root().IndexerThrowsException))
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return Obj;
            }
        }

        /// <summary>
        /// Calls Name directly, so a missing name gives false and never the indexer's exception.
        /// </summary>
        public bool ContainsName(string name)
        {
            return Name(name) != null;
        }

        /// <summary>
        /// Scans linearly and compares upper-cased names, so "Report" matches "REPORT". A null name
        /// gives null, members with a null Name are skipped, and the first match in enumeration
        /// order wins. ToUpper uses the current culture.
        /// </summary>
        private ProjectContent Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }
            ProjectContent Obj = null;
            ProjectContentsEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                Obj = enumerator.Current;
                if ((Obj != null) && (Obj.Name != null) && (Obj.Name.ToUpper().Equals(membername.ToUpper())))
                {
                    return Obj;
                }
            }
            return null;
        }

        public override string ObjectType() { return "ProjectContent"; }
        internal override string IdentificationColumn() { return "ID"; }
        internal override bool IsSsoMember() { return false; }
        internal override bool MultipleParentType() { return true; }
        internal override bool CheckoutEnabled() { return true; }

        /// <summary>
        /// Null for a collection built without a parent, such as the one RummageTrashcan returns.
        /// </summary>
        internal Project Parent
        {
            get
            {
                return ((Project)(m_Parent));
            }
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold Guid text, or the Guid constructor throws.
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            ProjectContent Obj = Root().Factory.CreateProjectContent(ID, this, IsReadOnly);
            if (Obj != null)
            {
                // A member that is already valid or checked out keeps its current values instead
                // of taking the row's.
                if (!Obj.IsValid && !Obj.IsCheckedout)
                {
                    Obj.Refresh(dr);
                }
            }
            // Any failure here, including a missing StampStatus column or a null Obj, is
            // swallowed. The member is then returned without its stored status and without
            // PostInitialize.
            try
            {
                EObjectStatus stamp = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
                Obj.InitStatus(stamp, false);
                Obj.PostInitialize();
            }
            catch (Exception ex)
            {
            }
            return Obj;
        }

        public ProjectContent Add()
        {
            // Creates the member under a fresh random Guid.
            return Add(Guid.NewGuid());
        }

        public ProjectContent Add(Guid id)
        {
            OnAccess();
            ProjectContent Obj = null;
            // A read-only collection throws. Otherwise the new member is marked New, given the
            // project's ID and post-initialized, and only then added. A null from the factory
            // comes back as null with nothing added.
            if (!IsReadOnly)
            {
                Obj = Root().Factory.CreateProjectContent(id, this, IsReadOnly);
                if (Obj != null)
                {
                    Obj.InitStatus(EObjectStatus.New, true);
                    Obj.IDProject = m_Parent.Identification();
                    Obj.PostInitialize();
                    AddMemberToCollection(Obj);
                } 
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return Obj;
        }

        /// <summary>
        /// Casts each DictionaryEntry's Value to ProjectContent, and foreach and the Name lookup
        /// walk members through it.
        /// </summary>
        public class ProjectContentsEnumerator
        {
            private IEnumerator baseEnumerator;

            public ProjectContentsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ProjectContent Current
            {
                get
                {
                    DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
                    return (ProjectContent)entry.Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
