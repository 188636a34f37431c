/*
 * Keeps the ReportingBook members under one parent, stored in m_diction keyed by Guid. Members can
 * be looked up by Guid, by position through an optional order list, or by case-insensitive name.
 * Members can also be created through the root's Factory, either from database rows or as new
 * unsaved objects. RummageTrashcan returns the trashed books as a separate read-only collection.
 */
using System;
using System.Collections;
using System.Data;
using System.Collections.Generic;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree 
{
	public class ReportingBooks : DataCollectionBase 
	{
		#region Constructor

		protected internal ReportingBooks(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

        #endregion

        #region Indexers

        /// <summary>
        /// A missing key returns null, unless the root's IndexerThrowsException is set, in which
        /// case it throws.
        /// </summary>
        public ReportingBook this[System.Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object mbr = m_diction[key];
                if (mbr == null && this.Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                return (ReportingBook)mbr;
            }
        }

        /// <summary>
        /// Returns null when no member sits at Index, so an index past the end or a negative index
        /// on the enumerator path gives null.
        /// </summary>
        public ReportingBook this[int Index]
        {
            get
            {
                int i = -1;
                ReportingBook entry = null;

                if (m_orderlist == null)
                {
                    // Without an order list, the position is the enumeration order of the
                    // dictionary, found by counting from 0.
                    ReportingBooksEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        i++;
                        entry = enumerator.Current;

                        if (i==Index)
                            return entry;
                    }
                }
                else
                {
                    // This catches members that are not yet ordered. For example, with 2 ordered
                    // ids and 3 members, Index 2 appends the third id at position 2 and then
                    // returns it.
                    if(Index >= m_orderlist.Count)
                    {
                        DataObjectBase member;
                        Guid key;
                        foreach (DictionaryEntry de in m_diction)
                        {
                            member = (DataObjectBase)de.Value;
                            key = member.Identification();
                            if (!m_orderlist.ContainsValue(key))
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid id = m_orderlist[Index];
                        // Resolves through the Guid indexer, so the timestamp check, access hook
                        // and throw-on-missing rule apply here too.
                        return this[id];
                    }
                }

                return null;
            }
        }

        #endregion

        #region MemberRetrievingMethods

        /// <summary>
        /// Wraps the base enumerator, whose items are DictionaryEntry pairs, so callers get typed
        /// ReportingBook values.
        /// </summary>
        public ReportingBooksEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ReportingBooksEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Returns null instead of an empty collection. It also returns null when the database
        /// refresh fails, since that exception is only logged.
        /// </summary>
        public ReportingBooks RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();

            // A trash collection has no parent and cannot be added to; it shares this collection's
            // root and where clause.
            ReportingBooks trash = new ReportingBooks(null, true); //create a collection to return

            trash.m_isTrash = true;
            trash.Root(this.Root());
            trash.m_WhereClause = m_WhereClause;

            //Add only the keys, the objects are already available in the other collection
            ReportingBook book;
            foreach (object o in m_trashcan)
            {
                book = (ReportingBook)((DictionaryEntry)o).Value;
                if (book != null)
                    trash.m_diction.Add(book.Identification(), book);
            }

            //if trash still empty, fill it with data from the database
            if (trash.Count == 0)
            {
                try
                {
                    trash.Refresh(true);
                    // Caches the loaded trash in m_trashcan by identification, so later calls are
                    // answered from memory instead of the database.
                    foreach (ReportingBook trashed in trash)
                        m_trashcan[trashed.Identification()] = trashed;
                }
                catch (Exception exc)
                {
                    Tools.Log.LOG.WriteError(exc);
                }
            }

            //if no trashcan exists, return null -> no trash...
            if (trash.Count == 0)
                return null;
            else
                return trash;
        }
        #endregion

        #region MemberReturningMethods

        /// <summary>
        /// Same null-or-throw rule as the Guid indexer, but the lookup is by name.
        /// </summary>
        public ReportingBook this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                ReportingBook mbr = Name(memberName);
                if (mbr == null && this.Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
                return mbr;
            }
        }

        public bool ContainsName(string name)
        {
            return !(Name(name) == null);
        }

        /// <summary>
        /// A linear scan that returns the first match, comparing names with ToUpper, so "Sales"
        /// matches "SALES"; a null name or a member without a name never matches.
        /// </summary>
        private ReportingBook Name(string membername)
        {
            if (membername == null) 
                return null;

            ReportingBook entry = null;
            ReportingBooksEnumerator enumerator = GetEnumerator();
            while(enumerator.MoveNext())
            {
                entry = enumerator.Current;
                if (entry != null && entry.Name != null && entry.Name.ToUpper().Equals(membername.ToUpper()))
                    return entry;
            }
            return null;
        }
        #endregion

        #region Override

        /// <summary>
        /// Also used as the type name in the not-found and read-only exceptions.
        /// </summary>
        public override string ObjectType()
        {
            return "ReportingBook";
        }

        /// <summary>
        /// CreateMember reads a row's identity from this column.
        /// </summary>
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
        /// Trash collections have a null parent, so this returns null for them.
        /// </summary>
        internal ReportingBookFolder Parent
        {
            get
            {
                return (ReportingBookFolder)m_Parent;
            }
        }
        #endregion

        #region Factory Methods

        /// <summary>
        /// The factory receives the ID and IDReportingBookType values from the row. The row data is
        /// applied only to a member that is neither valid nor checked out, so an existing
        /// checked-out object keeps its state.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // new Guid throws a FormatException if the column text is not a GUID.
            Guid idTmp = new Guid(dr[IdentificationColumn()].ToString());

            ReportingBook mbr = this.Root().Factory.CreateReportingBook(idTmp, new Guid(dr["IDReportingBookType"].ToString()), this, this.IsReadOnly);
            if (mbr != null && !mbr.IsValid && !mbr.IsCheckedout)
                mbr.Refresh(dr);

            // Any exception here is swallowed; for example, if the factory returned null, the
            // failed status call is caught and null is returned.
            try
            {
                EObjectStatus estatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                mbr.InitStatus(estatus, false);
                mbr.PostInitialize();
            }
            catch (Exception)
            {
            }

            return mbr;
        }

        /// <summary>
        /// Generates a fresh ID for the new member.
        /// </summary>
        public ReportingBook Add(Guid idIDReportingBookType)
        {
            return Add(Guid.NewGuid(), idIDReportingBookType);
        }

        /// <summary>
        /// Throws CollectionIsReadOnlyException on a read-only collection; if the factory yields
        /// null, nothing is added and null is returned.
        /// </summary>
        public ReportingBook Add(Guid id, Guid idIDReportingBookType)
        {
            OnAccess();

            ReportingBook returned = null;
            if (!IsReadOnly)
            {
                // Create new Reporting Book
                ReportingBook newReportingBook = this.Root().Factory.CreateReportingBook(id, idIDReportingBookType, this, this.IsReadOnly);

                if (newReportingBook != null)
                {
                    // Set new object status to Added
                    newReportingBook.InitStatus(EObjectStatus.New, true);

                    // Set uninitialized attributes to the default
                    newReportingBook.ReportingBookTypeID = idIDReportingBookType;
                    // Links the new book to the folder that owns this collection; the read-only
                    // check above keeps parentless trash collections from getting here.
                    newReportingBook.IDReportingParentBookFolder = this.m_Parent.Identification();

                    // Called after the type and parent are set and before the member joins the
                    // collection.
                    newReportingBook.PostInitialize();
                    
                    // Add new data object to the collection
                    AddMemberToCollection(newReportingBook);
                    returned = newReportingBook;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return returned;
        }
        #endregion

        #region ReportingBooksEnumerator

        /// <summary>
        /// Current casts each base item to DictionaryEntry and returns its Value, so the wrapped
        /// enumerator must yield DictionaryEntry items.
        /// </summary>
        public class ReportingBooksEnumerator
        {
            private IEnumerator baseEnumerator;
        
	        public ReportingBooksEnumerator(IEnumerator baseEnum)
	        {
                baseEnumerator = baseEnum;
	        }

	        public bool MoveNext()
	        {
                return baseEnumerator.MoveNext();
	        }

	        public ReportingBook Current
	        {
		        get
		        {
			        object entry = baseEnumerator.Current;
			        return (ReportingBook)((DictionaryEntry)entry).Value;
		        }
	        }

	        public void Reset()
	        {
                baseEnumerator.Reset();
	        }
        }
        #endregion
    }
}
