/*
 * Keyed collection of ApplicationParticipationReserve members, held by Guid in the base class's
 * m_diction and read through a Guid indexer, a positional indexer and a typed enumerator. Add
 * creates a New member through the root factory and stamps it with the parent's identification in
 * IDPartChange; CreateMember builds members from DataRows and sets their status from StampStatus.
 * The Guid indexer and GetEnumerator run CheckTimeStamp and OnAccess before reading.
 * RummageTrashcan returns removed members as a separate read-only collection.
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
    
    public class ApplicationParticipationReserves : DataCollectionBase
    {
        protected internal
            ApplicationParticipationReserves(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

        #region Public Properties
		
        /// <summary>
        /// An unknown key yields null, or throws MemberDoesNotExistOrIsNotAccessibleException when
        /// the root's IndexerThrowsException is set.
        /// </summary>
        public ApplicationParticipationReserve this[System.Guid key]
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
                return (ApplicationParticipationReserve)obj;
            }
        }
        /// <summary>
        /// With no m_orderlist, Index counts along enumeration order, so Index 0 is the first
        /// member yielded; otherwise Index is mapped to a Guid and resolved through the Guid
        /// indexer.
        /// </summary>
        public ApplicationParticipationReserve this[int Index] 
        {
            get
            {
                int j = -1;
                ApplicationParticipationReserve Result = null;

                if (m_orderlist == null)
                {
                    ApplicationParticipationReservesEnumerator enumerator = GetEnumerator();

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
                    // Members missing from m_orderlist are appended at the end before lookup: with
                    // 2 listed and 4 held, the other two take positions 2 and 3.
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
                    // An index still at or past the count after the top-up returns null.
                    if (Index < m_orderlist.Count)
                    {
                        Guid ItemID = m_orderlist[Index];
                        return this[ItemID];
                    }

                }
                // Also reached when enumeration ends before reaching Index.
                return null;
            }
        }

        public ApplicationParticipationReservesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ApplicationParticipationReservesEnumerator(base.GetEnumerator());
        }
        #endregion

        #region Other public properties and methods

		/// <summary>
		/// Uses a fresh random Guid as the new member's identity.
		/// </summary>
		public ApplicationParticipationReserve Add()
		{
			return Add(Guid.NewGuid());
		}
        /// <summary>
        /// A read-only collection throws CollectionIsReadOnlyException before the parent is read; a
        /// trash collection from RummageTrashcan has a null parent but is read-only, so it stops
        /// there. The member gets status New and IDPartChange from the parent's identification, is
        /// post-initialized, and only then joins the collection.
        /// </summary>
        public ApplicationParticipationReserve Add(Guid id)
        {
            OnAccess();
            ApplicationParticipationReserve Result = null;
            if (!IsReadOnly)
            {
                ApplicationParticipationReserve obj = Root().Factory.CreateApplicationParticipationReserve(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus(EObjectStatus.New, true);
					obj.IDPartChange=m_Parent.Identification();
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
        /// Unwraps the base enumerator's DictionaryEntry items into typed members.
        /// </summary>
        public class ApplicationParticipationReservesEnumerator
        {
            #region Fields

            private System.Collections.IEnumerator baseEnumerator;

            #endregion

            #region  Constructor
            public ApplicationParticipationReservesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            #endregion

            #region Methods
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }


            public ApplicationParticipationReserve Current
            {
                get
                {
                    return (ApplicationParticipationReserve)((DictionaryEntry)baseEnumerator.Current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
            #endregion
        }
			
        /// <summary>
        /// Builds a detached read-only trash collection with this root and where clause from
        /// m_trashcan. If that finds nothing it refreshes the trash collection from the store and
        /// writes each result back into m_trashcan for later calls, logging and swallowing any
        /// failure. Returns null when nothing is found.
        /// </summary>
        public ApplicationParticipationReserves RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            ApplicationParticipationReserves Trash = new ApplicationParticipationReserves(null, true);
            Trash.m_isTrash = true;
            Trash.Root(Root());
            Trash.m_WhereClause = m_WhereClause;

            foreach (DictionaryEntry entry in m_trashcan)
            {
                ApplicationParticipationReserve o = (ApplicationParticipationReserve)entry.Value;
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
        /// Type name passed to this collection's exceptions.
        /// </summary>
        public override string ObjectType()
        {
            return "ApplicationParticipationReserve";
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
        /// Casts the stored parent; a null parent gives null, and a parent of another type makes
        /// the cast throw.
        /// </summary>
        internal ApplicationParticipationChange Parent
        { 
            get
            {
                return (ApplicationParticipationChange)m_Parent;
            }
        }

        /// <summary>
        /// The ID column's text must parse as a Guid. Row data is applied only to an object that is
        /// neither valid nor checked out, keeping checked-out edits. Failures in reading
        /// StampStatus, InitStatus or PostInitialize are swallowed and the member is returned
        /// anyway.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());

            ApplicationParticipationReserve obj = Root().Factory.CreateApplicationParticipationReserve(ID, this, IsReadOnly);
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
