/*
 * Keyed collection of AleaPreferredRole members, held by Guid in the base class's m_diction and
 * read through a Guid indexer, a positional indexer and a typed enumerator. Members come from Add,
 * which asks the root factory for an object marked New, or from CreateMember, which builds one
 * from a DataRow and takes its status from the row's StampStatus column. The Guid indexer and
 * GetEnumerator run CheckTimeStamp and OnAccess before touching the dictionary, and the positional
 * indexer reads through one of them. RummageTrashcan exposes removed members as a separate
 * read-only collection built from m_trashcan.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;
using AlnoLix.Replication;
using AlnoLix.LogAPI;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    
    public class AleaPreferredRoles : DataCollectionBase
    {
        protected internal
            AleaPreferredRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

        #region Public Properties
		
        /// <summary>
        /// Returns null for an unknown key unless the root's IndexerThrowsException flag is set, in
        /// which case it throws MemberDoesNotExistOrIsNotAccessibleException naming this
        /// collection's object type.
        /// </summary>
        public AleaPreferredRole this[System.Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (AleaPreferredRole)obj;
            }
        }
        /// <summary>
        /// Without m_orderlist the position counts along the dictionary's enumeration order, so
        /// Index 2 returns the third member the enumerator yields; with m_orderlist the position
        /// maps to a Guid that is then resolved through the Guid indexer.
        /// </summary>
        public AleaPreferredRole this[int Index] 
        {
            get
            {
                int j = -1;
                AleaPreferredRole Result = null;

                if (m_orderlist == null)
                {
                    AleaPreferredRolesEnumerator enumerator = GetEnumerator();

                    while (enumerator.MoveNext())
                    {
                        j++;
                        Result = enumerator.Current;
                        if (j == Index)
                        {
                            return Result;
                        }
                    }
                }
                else
                {
                    // An index at or past the known order first appends each dictionary member not
                    // yet listed, numbering from the current count: with 3 listed and 5 held, the
                    // two missing members get positions 3 and 4.
                    if (Index >= m_orderlist.Count)
                    {
                        DataObjectBase obj = null;
                        Guid id;
                        foreach (DictionaryEntry de in m_diction)
                        {
                            obj = (DataObjectBase)de.Value;
                            id = obj.Identification();
                            if (!m_orderlist.ContainsValue(id))
                                m_orderlist.Add(m_orderlist.Count, obj.Identification());
                        }
                    }
                    // An index still at or past the count after that top-up falls through to null
                    // instead of throwing.
                    if (Index < m_orderlist.Count)
                    {
                        Guid ItemID = m_orderlist[Index];
                        return this[ItemID];
                    }

                }
                // Also reached when the enumerator runs out before reaching Index.
                return null;
            }
        }

        public AleaPreferredRolesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new AleaPreferredRolesEnumerator(base.GetEnumerator());
        }
        #endregion

        #region Other public properties and methods

		/// <summary>
		/// Creates a member under a fresh random Guid.
		/// </summary>
		public AleaPreferredRole Add()
		{
			return Add(Guid.NewGuid());
		}
        /// <summary>
        /// Throws CollectionIsReadOnlyException on a read-only collection and returns null if the
        /// factory yields no object. The member is marked New, linked to the parent only when that
        /// parent is an Alea, post-initialized, and only then added, so it is complete before it
        /// joins the collection.
        /// </summary>
        public AleaPreferredRole Add(Guid id)
        {
            OnAccess();
            AleaPreferredRole Result = null;
            if (!IsReadOnly)
            {
                AleaPreferredRole obj = Root().Factory.CreateAleaPreferredRole(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus(EObjectStatus.New, true);
					if (m_Parent is Alea)
					{
						obj.Alea = (Alea)m_Parent;
					}
					obj.PostInitialize();

                    AddMemberToCollection(obj);
                    Result = obj;
                }
            }
            else
                throw new CollectionIsReadOnlyException(this.ObjectType());

            return Result;
        }
        /// <summary>
        /// Typed wrapper over the base enumerator, whose items are DictionaryEntry values carrying
        /// the member in Value.
        /// </summary>
        public class AleaPreferredRolesEnumerator
        {
            #region Fields

            private System.Collections.IEnumerator baseEnumerator;

            #endregion

            #region  Constructor
            public AleaPreferredRolesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            #endregion

            #region Methods
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }


            public AleaPreferredRole Current
            {
                get
                {
                    return (AleaPreferredRole)((DictionaryEntry)baseEnumerator.Current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
            #endregion
        }
			
        /// <summary>
        /// Builds a detached read-only collection flagged as trash, sharing this root and where
        /// clause, from the entries in m_trashcan. When that yields nothing it refreshes the trash
        /// collection from the store and copies the results back into m_trashcan so the next call
        /// finds them there; a failure is logged and swallowed. Returns null rather than an empty
        /// collection.
        /// </summary>
        public AleaPreferredRoles RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            AleaPreferredRoles Trash = new AleaPreferredRoles(null, true);
            Trash.m_isTrash = true;
            Trash.Root(Root());
            Trash.m_WhereClause = m_WhereClause;

            foreach (DictionaryEntry entry in m_trashcan)
            {
                AleaPreferredRole o = (AleaPreferredRole)entry.Value;
                if (o != null)
                    Trash.m_diction.Add(o.Identification(), o);
            }

            if (Trash.Count == 0)
            {
                try
                {
                    Trash.Refresh(true);

                    foreach (DataObjectBase obj in Trash)
                        m_trashcan[obj.Identification()] = obj;
                }
                catch (Exception ex)
                {
                    LOG.WriteError(ex);
                }
            }

            if (Trash.Count == 0) return null;
            return Trash;

        }

        #endregion

        /// <summary>
        /// Passed as the type name to the exceptions this collection raises.
        /// </summary>
        public override string ObjectType()
        {
            return "PreferredModelRoleAuthorizationObject";
        }

        #region DP Impls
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

        /// <summary>
        /// The ID column's text is parsed as a Guid, so a value that is not a Guid string throws.
        /// Row data is applied only to an object that is neither valid nor checked out, so
        /// checked-out edits are kept. Any exception while reading StampStatus, setting status or
        /// post-initializing is swallowed and the member is still returned.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());

            AleaPreferredRole obj = Root().Factory.CreateAleaPreferredRole(ID, this, IsReadOnly);
            if (obj != null)
            {
	            if ((obj.IsValid == false) && (obj.IsCheckedout == false))
    	            obj.Refresh(dr);
        		try
    			{
    				EObjectStatus status = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
            	    obj.InitStatus(status, false);
    				obj.PostInitialize();
    			} catch(Exception)
    			{}
			}

            return obj;
        }

        #endregion
    }
}
