/*
 * A typed collection of ProjectSharedStringType members built on DataCollectionBase, with lookup
 * by Guid key, by position, by case-insensitive name and by enum key. Most public entry points
 * call CheckTimeStamp and then OnAccess before reading m_diction, which holds members keyed by
 * their Guid. Members come either from database rows through CreateMember or new through Add; both
 * create them through the root's Factory and then run InitStatus and PostInitialize.
 * RummageTrashcan builds a separate read-only collection of deleted members from m_trashcan, and
 * loads from the database when that cache yields nothing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Security.Crypto;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.RightsManager;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ReplicationService;
using AlnoLix.ServerAPI.AttributeService;

using AlnoLix.LogAPI.Log;
using AlnoLix.LogAPI.Log.Appender;
using AlnoLix.LogAPI.Action;

namespace AlnoLix.Tree
{
    public class ProjectSharedStringTypes : DataCollectionBase
    {
        #region constructors and destructors
        /// <summary>
        /// Parent and ReadOnly go straight to the base class; RummageTrashcan uses this with a null
        /// parent and ReadOnly true.
        /// </summary>
        protected internal ProjectSharedStringTypes(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        #endregion constructors and destructors

        /// <summary>
        /// Lets foreach over the collection yield typed members: the base enumerator yields
        /// DictionaryEntry items, and Current casts each entry's Value.
        /// </summary>
        public class ProjectSharedStringTypesEnumerator
        {
            public ProjectSharedStringTypesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ProjectSharedStringType Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    // Any item that is not a DictionaryEntry makes this cast throw
                    // InvalidCastException.
                    return (ProjectSharedStringType)((DictionaryEntry)obj).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }

            private IEnumerator baseEnumerator;
        }

        #region IProjectSharedStringTypes Members
        #region Property: this["ID"]
        public ProjectSharedStringType this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                // If the key is missing and the root does not ask for exceptions, the caller gets
                // null.
                if ((obj == null) && (this.Root().IndexerThrowsException))
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ProjectSharedStringType)obj;
            }
        }
        #endregion Property: this["ID"]

        #region Property: this[Integer Index]
        public ProjectSharedStringType this[Int32 Index]
        {
            get
            {
                // i starts at -1 so the first member counts as index 0; a negative or too large
                // Index ends at the final return null.
                int i = -1;
                ProjectSharedStringType obj = null;
                if (m_orderlist == null)
                {
                    foreach (ProjectSharedStringType tmp_member in this)
                    {
                        i++;
                        obj = tmp_member;
                        if (i == Index)
                        {
                            return obj;
                        }

                    }
                }
                else
                {
                    // When Index lies past the known order, every member of m_diction not yet in
                    // m_orderlist is appended under key Count. For example, with 2 ordered entries
                    // and 3 members, Index 2 appends the missing member at key 2 and then returns
                    // it.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)entry.Value;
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
                        // Going through the Guid indexer applies the time stamp check, OnAccess
                        // and the exception setting here as well.
                        return this[key];
                    }
                }
                return null;
            }
        }
        #endregion Property: this[Integer Index]

        public ProjectSharedStringTypesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ProjectSharedStringTypesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Ermittelt die gelöschten Elemente aus der Tabelle ProjectSharedStringType und übergibt diese als ProjectSharedStringTypes.
        /// </summary>
        /// <returns>Gelöschte Elemente.</returns>
        public ProjectSharedStringTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash collection has no parent and is read-only; it shares this collection's
            // root, so Factory and IndexerThrowsException come from the same place, and it keeps
            // the same m_WhereClause for the Refresh below.
            ProjectSharedStringTypes trashCollection = new ProjectSharedStringTypes(null, true);
            trashCollection.m_isTrash = true;
            trashCollection.Root(this.Root());
            trashCollection.m_WhereClause = this.m_WhereClause;
            foreach (DictionaryEntry entry in m_trashcan)
            {
                ProjectSharedStringType ro = (ProjectSharedStringType)entry.Value;
                // Null entries in the trashcan are skipped.
                if (ro != null)
                {
                    trashCollection.m_diction.Add(ro.Identification(), ro);
                }
            }

            // Only when the cache holds nothing is a Refresh(true) tried, and each loaded member
            // is then written back into m_trashcan under its Guid, so later calls can use the
            // cache.
            if (trashCollection.Count == 0)
            {
                try
                {
                    trashCollection.Refresh(true);
                    foreach (DataObjectBase member in trashCollection)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception e)
                {
                    // Errors during the refresh are logged and not rethrown, so the caller then
                    // receives null.
                    Log.LOG.WriteError(e);
                }
            }

            // An empty result gives null, not an empty collection, so callers must check for null.
            if (trashCollection.Count == 0)
            {
                return null;
            }
            return trashCollection;
        }

        #region Property: this[String memberName]
        public ProjectSharedStringType this[String memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                ProjectSharedStringType obj = Name(memberName);
                if ((obj == null) && (this.Root().IndexerThrowsException))
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return obj;
            }
        }

        /// <summary>
        /// Uses the same scan as the string indexer but never throws, whatever
        /// IndexerThrowsException says.
        /// </summary>
        public bool ContainsName(string name)
        {
            return Name(name) != null;
        }

        /// <summary>
        /// Linear scan through the typed enumerator, so each call also runs CheckTimeStamp and
        /// OnAccess. Names are compared after ToUpper, so "abc" finds a member named "ABC". The
        /// first match wins, and members with a null Name are skipped.
        /// </summary>
        private ProjectSharedStringType Name(String membername)
        {
            if (membername == null)
            {
                return null;
            }
            ProjectSharedStringType member = null;

            foreach (ProjectSharedStringType tmp_member in this)
            {
                member = tmp_member;
                if (member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return member;
                }
            }
            return null;
        }
        #endregion Property: this[String memberName]

        /// <summary>
        /// "Geschlossener" Index
        /// </summary>
        public ProjectSharedStringType this[EProjectSharedStringType enumKey]
        {
            get
            {
                // The enum value is mapped to its fixed Guid, so the lookup behaves exactly like
                // the Guid indexer.
                Guid id = ProjectSharedStringType.GetEnumID(enumKey);
                return this[id];
            }
        }
        #region DataCollectionBase Memberfunktionen
        public override String ObjectType()
        {
            return "ProjectSharedStringType";
        }
        /// <summary>
        /// Liefert die Kennung der Identifizierungsspalte
        /// </summary>
        /// <returns>Spaltenname</returns>
        internal override String IdentificationColumn()
        {
            // CreateMember reads this column to get each row's Guid.
            return "ID";
        }
        /// <summary>
        /// Läßt das Objekt fragen, ob es SsoMember ist.
        /// Muß von Objekten implementiert werden, die SsoMember sein können.
        /// </summary>
        /// <returns>Ist ein SSOMember?</returns>
        internal override bool IsSsoMember()
        {
            return false;
        }
        /// <summary>
        /// Fragt das Objekt, ob es als einziges Element im Container vorkommen kann. true, wenn es mehrfach vorkommen kann.
        /// </summary>
        /// <returns>Ist das Element mehrfach in einem Container möglich.</returns>
        internal override bool MultipleParentType()
        {
            return true;
        }
        /// <summary>
        /// Kann ein Member dieser Klasse ausgecheckt werden oder wird diese Funktionalität nicht unterstützt?
        /// </summary>
        /// <returns>Gibt es für ein Member dieser Klasse die Funktionalität Checkout oder nicht</returns>
        internal override bool CheckoutEnabled()
        {
            return false;
        }


        /// <summary>
        /// Builds a member from a database row. The ID column's text is parsed as a Guid, and text
        /// in any other format throws FormatException. The row data is applied only when the member
        /// is not yet valid and not checked out.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            ProjectSharedStringType tmp_member = this.Root().Factory.CreateProjectSharedStringType(ID, this, IsReadOnly);

            if (tmp_member != null && !tmp_member.IsValid && !tmp_member.IsCheckedout)
            {
                tmp_member.Refresh(dr);
            }

            try
            {
                // Unlike Add, InitStatus gets false as its second argument. Exceptions from
                // InitStatus or PostInitialize are caught and dropped, so the member is returned
                // anyway.
                EObjectStatus status = EObjectStatus.New;
                tmp_member.InitStatus(status, false);
                tmp_member.PostInitialize();
            }
            catch (Exception)
            {
            }
            return tmp_member;
        }

        #region Elemente einfügen
        public ProjectSharedStringType Add()
        {
            // Each call creates a fresh Guid for the new member.
            return Add(Guid.NewGuid());
        }

        public ProjectSharedStringType Add(Guid id)
        {
            OnAccess();
            ProjectSharedStringType tmp_member = null;
            // A read-only collection throws CollectionIsReadOnlyException; otherwise the result is
            // null only when the factory returns null.
            if (!IsReadOnly)
            {
                ProjectSharedStringType tmp = this.Root().Factory.CreateProjectSharedStringType(id, this, IsReadOnly);
                if (tmp != null)
                {
                    tmp.InitStatus(EObjectStatus.New, true);
                    tmp.PostInitialize();
                    // Added only after InitStatus and PostInitialize have run, so the collection
                    // never holds a half-initialized member from this path.
                    AddMemberToCollection(
                        tmp
                    );
                    tmp_member = tmp;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }

            return tmp_member;
        }
        #endregion
        #endregion DataCollectionBase Memberfunktionen
        #endregion  IProjectSharedStringTypes Members
    }
}
