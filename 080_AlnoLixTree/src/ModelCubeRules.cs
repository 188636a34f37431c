/*
 * Collection of ModelCubeRule objects keyed by Guid on top of DataCollectionBase, whose m_diction,
 * m_orderlist and m_trashcan it uses. The Guid indexer and GetEnumerator call CheckTimeStamp and
 * OnAccess before reading m_diction, and the position indexer routes through them. Members arrive
 * from data rows through CreateMember or from Add, which makes a new rule with a fresh or given
 * Guid and marks it New. RummageTrashcan returns a separate read-only collection of the rules in
 * the trashcan, caching what it loads back into m_trashcan.
 */
using System;
using ServerAPI = AlnoLix.ServerAPI;
using AlnoLix.Tree;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    public class ModelCubeRules : DataCollectionBase
    {
        protected internal ModelCubeRules(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Returns the rule for the Guid, or null when m_diction yields nothing. When the Root's
        /// IndexerThrowsException is set, a missing rule throws
        /// MemberDoesNotExistOrIsNotAccessibleException instead.
        /// </summary>
        public ModelCubeRule this[System.Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object o = m_diction[key];
                if (o == null && Root().IndexerThrowsException) {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ModelCubeRule)o;
            }
        }

        /// <summary>
        /// Without an order list, returns the entry at that position by a full walk in enumeration
        /// order. With one, m_orderlist maps the position to a Guid and the rule is fetched through
        /// the Guid indexer, so its access checks and missing-key rule apply.
        /// </summary>
        public ModelCubeRule this[int Index]
        {
            get
            {
                int x = -1;
                ModelCubeRule member;
                if (m_orderlist == null)
                {
                    ModelCubeRulesEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        x++;
                        member = enumerator.Current;
                        if (x == Index)
                        {
                            return member;
                        }
                    }
                }
                else
                {
                    // A position past the end of the list first appends every member not yet
                    // listed, each under the next free position. Example: with 3 listed and 5
                    // members, asking for index 4 appends the two unlisted Guids as positions 3
                    // and 4, then returns the second of them.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (System.Collections.DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase ob = (DataObjectBase)entry.Value;
                            System.Guid guid = ob.Identification();
                            if (!m_orderlist.ContainsValue(guid))
                            {
                                m_orderlist.Add(m_orderlist.Count, ob.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        System.Guid CollectionKey;
                        CollectionKey = m_orderlist[Index];
                        return this[CollectionKey];
                    }
                }
                // Reached when the walk ends before the position, or the position still lies
                // beyond the list after appending.
                return null;
            }
        }

        #region iEnumerator

        #region strongly typed enumerators
        /// <summary>
        /// Public and hiding the base method, so a foreach over a ModelCubeRules variable uses it
        /// and passes the same CheckTimeStamp and OnAccess calls as a Guid lookup.
        /// </summary>
        public new ModelCubeRulesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ModelCubeRulesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Yields each dictionary Value cast to ModelCubeRule; the keys are not exposed.
        /// </summary>
        public class ModelCubeRulesEnumerator
        {
            System.Collections.IEnumerator baseEnumerator;

            public ModelCubeRulesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public ModelCubeRule Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (ModelCubeRule)((System.Collections.DictionaryEntry)current).Value;
                }
            }
            public void Reset() { baseEnumerator.Reset(); }
        }

        #endregion
        #endregion //iEnumerator

        #region RummageTrashcan
        /// <summary>
        /// Builds a new read-only collection with no parent, marked as trash, sharing this
        /// collection's Root and where clause, and copies in the non-null rules from this
        /// collection's trashcan.
        /// </summary>
        public ModelCubeRules RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();

            ModelCubeRules Result = new ModelCubeRules(null, true);
            Result.m_isTrash = true;
            Result.Root(Root());
            Result.m_WhereClause = m_WhereClause;
            foreach (System.Collections.DictionaryEntry entry in this.m_trashcan)
            {
                ModelCubeRule ob = (ModelCubeRule)entry.Value;
                if (ob != null)
                {
                    Result.m_diction.Add(ob.Identification(), ob);
                }
            }
            // With nothing cached, the trash collection refreshes itself, and each loaded member
            // is stored in m_trashcan by its Guid so later calls can reuse it. Any failure is
            // logged and treated as an empty result.
            if (Result.Count == 0)
            {
                try
                {
                    Result.Refresh(true);
                    foreach (DataObjectBase member in Result)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception ex)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            // Callers get null rather than an empty collection.
            if (Result.Count == 0)
            {
                return null;
            }
            return Result;
        }
        #endregion

        #region Overrides
        /// <summary>
        /// Type name for this collection's members, also used in the read-only and missing-member
        /// exceptions.
        /// </summary>
        public override string ObjectType()
        {
            return ("ModelCubeRule");
        }

        internal override string IdentificationColumn()
        {
            return ("ID");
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

        /// <summary>
        /// Parses the row's ID column text as a Guid, which throws FormatException for text not in
        /// Guid form, then gets the rule from the factory. Row values are copied in only when the
        /// member is not yet valid and not checked out, so a checked-out rule keeps its in-memory
        /// values.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            System.Guid ID = new System.Guid(dr[this.IdentificationColumn()].ToString());
            ModelCubeRule Member = this.Root().Factory.CreateModelCubeRule(ID, this, IsReadOnly);
            if (Member != null && !Member.IsValid && !Member.IsCheckedout)
            {
                Member.Refresh(dr);
            }
            // Sets the status from the row's StampStatus number and finishes initialisation. Any
            // exception here, such as a missing or non-numeric StampStatus, is swallowed and the
            // member is returned with whatever status it had.
            try
            {
                ServerAPI.Database.EObjectStatus status = (ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
                Member.InitStatus(status, false);
                Member.PostInitialize();
            }
            catch (System.Exception)
            {
            }
            return Member;
        }
        #endregion // Overrides

        #region Add, Remove, Delete
        /// <summary>
        /// Adds a rule under a newly generated Guid.
        /// </summary>
        public ModelCubeRule Add()
        {
            return Add(System.Guid.NewGuid());
        }
        /// <summary>
        /// Creates a rule through the factory, marks it New, links it to the parent when that
        /// parent is a ModelCube, runs PostInitialize and stores it. A read-only collection throws
        /// CollectionIsReadOnlyException. A null from the factory returns null and adds nothing.
        /// </summary>
        public ModelCubeRule Add(System.Guid id)
        {
            OnAccess();

            ModelCubeRule Result = null;
            if (!IsReadOnly)
            {
                ModelCubeRule obj = this.Root().Factory.CreateModelCubeRule(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
                    if (m_Parent is ModelCube) { obj.ModelCube = ((ModelCube)m_Parent); }
                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                    Result = obj;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return Result;
        }
        #endregion // Add, Remove, Delete
    }
}
