/*
 * Typed collection of ReportingBookReportType members built on DataCollectionBase, keyed by Guid
 * in m_diction. Beyond the key and position indexers it offers a case-insensitive name lookup and
 * a lookup by EReportingBookReportType. The enum lookup maps each value to a fixed id and then
 * goes through the Guid indexer. Checkout is disabled. Members made from rows are always given the
 * status New. RummageTrashcan gathers deleted members into a read-only collection and caches them
 * in m_trashcan.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tools;
using System.Data;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ReportingBookReportTypes: DataCollectionBase
    {
		protected internal ReportingBookReportTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
        {
		}
		
        /// <summary>
        /// Runs CheckTimeStamp and OnAccess first. A null result is returned as null unless
        /// Root().IndexerThrowsException is set.
        /// </summary>
        public ReportingBookReportType this[Guid key] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				object item = m_diction[key];
				if (item == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				else 
					return (ReportingBookReportType)item;
			}	
		} 
		
        /// <summary>
        /// Without an order list, the count starts at -1, so Index 0 is the first member
        /// enumerated. Anything out of range returns null.
        /// </summary>
        public ReportingBookReportType this[int Index] 
        {
            get 
            {
                int root = -1;
                if (m_orderlist == null) 
                {
                    ReportingBookReportType ReportingBookReportType = null;
                    ReportingBookReportTypesEnumerator enumerator = GetEnumerator();
                    while(enumerator.MoveNext()) 
                    {
                        root++;
                        ReportingBookReportType = enumerator.Current;
                        if (root == Index)
                            return ReportingBookReportType;
                    }
                }
                else 
                {
                    //the order list is completed with the ids of members not yet listed in it
                    if (Index >= m_orderlist.Count)
                    {
                        // Example: the order list holds 0→X and the dictionary holds X and Y. For
                        // Index 1, Y is appended at position 1 and is then returned through the
                        // Guid indexer.
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase dataObjectBase = (DataObjectBase)entry.Value;
                            Guid objID = dataObjectBase.Identification();

                            if (m_orderlist.ContainsValue(objID) == false)
                                m_orderlist.Add(m_orderlist.Count, dataObjectBase.Identification());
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

		
		public ReportingBookReportTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingBookReportTypesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Builds a read-only collection with no parent, marked as trash, that shares this root and
		/// where clause. When the cached trash is empty it loads with Refresh(true) and caches what
		/// it finds. Errors are logged and not rethrown, and an empty result gives null.
		/// </summary>
		public ReportingBookReportTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ReportingBookReportTypes collection = new ReportingBookReportTypes(null, true);
			collection.m_isTrash = true;
            
            collection.Root(Root());
            collection.m_WhereClause = m_WhereClause;
			
			foreach (object entry in m_trashcan)
            {
                ReportingBookReportType Member = (ReportingBookReportType)((System.Collections.DictionaryEntry)entry).Value;
				if (Member != null) 
					collection.m_diction.Add(Member.Identification(), Member);
            }
			if (collection.Count == 0) {
                try 
                {
                    collection.Refresh (true);
                    foreach (DataObjectBase member in collection) m_trashcan[member.Identification()] = member;
                }
                catch (Exception Ex)
                {
                    Log.LOG.WriteError(Ex);
                }
			} 
			
			if (collection.Count == 0) return null;
			return collection;
		}


        /// <summary>
        /// Looks up by name, but applies the throw-on-missing rule like the Guid indexer.
        /// </summary>
        public ReportingBookReportType this[string memberName] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				ReportingBookReportType item = Name(memberName);
				if (item == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				else 
					return item;
			}	
		} 
		
        /// <summary>
        /// Calls Name directly, so it never throws for a missing name whatever
        /// IndexerThrowsException is set to.
        /// </summary>
        public bool ContainsName(string name) 
        {
            return !(this.Name(name) == null);
        }
        

		/// <summary>
		/// A linear scan that compares both names upper-cased, so "summary" matches "Summary". The
		/// first match wins. A null argument, or members with null names, never match.
		/// </summary>
		private ReportingBookReportType Name(string membername)
		{
			if (membername == null) return null;
			ReportingBookReportType item = null;
			ReportingBookReportTypesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext())	
			{
				item = enumerator.Current;
				 if (item != null && item.Name != null && item.Name.ToUpper().Equals(membername.ToUpper()))
					return item;
			}
			return null;
		}
		
		/// <summary>
		/// The enum value is turned into its fixed Guid. A missing member then follows the Guid
		/// indexer's null-or-throw rule.
		/// </summary>
		public ReportingBookReportType this[EReportingBookReportType enumKey]
		{
			get
			{
				Guid id = ReportingBookReportType.GetEnumID(enumKey);
				return this[id];
			}
		}


		public override string ObjectType()
		{
			return "ReportingBookReportType";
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
            //The collection must not allow checkouts.
            return false;
        }


		/// <summary>
		/// The member is refreshed from the row only if it is not valid and not checked out. The
		/// status is always set to New, whatever the row holds. Exceptions from the status step are
		/// swallowed.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid objid = new Guid(dr[IdentificationColumn()].ToString());
			ReportingBookReportType Member = Root().Factory.CreateReportingBookReportType(objid, this, IsReadOnly);            
			if (Member != null && !Member.IsValid && !Member.IsCheckedout) 
            {
				Member.Refresh(dr);
			}
			try
			{
				EObjectStatus objStatus = EObjectStatus.New;
				Member.InitStatus(objStatus, false);
				Member.PostInitialize();
			}
			catch (Exception)
			{
			}
			return Member;
		}

		
		public ReportingBookReportType Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Unlike members read from rows, a new member gets no parent link here. A read-only
		/// collection throws CollectionIsReadOnlyException, and a null from the factory gives null.
		/// </summary>
		public ReportingBookReportType Add(Guid id)
		{
			OnAccess();
			ReportingBookReportType retvalue = null;
			if (!this.IsReadOnly)
			{
				ReportingBookReportType Member = Root().Factory.CreateReportingBookReportType(id, this, IsReadOnly);
				if (Member != null) 
				{
					Member.InitStatus(EObjectStatus.New, true);
					Member.PostInitialize();
					AddMemberToCollection(Member);
					retvalue = Member;
				}
			}
			else
				throw new CollectionIsReadOnlyException(this.ObjectType());
			return retvalue;
		}

		public class ReportingBookReportTypesEnumerator
		{			
			private System.Collections.IEnumerator baseEnumerator;
			
			public ReportingBookReportTypesEnumerator(System.Collections.IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingBookReportType Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					return (ReportingBookReportType)((System.Collections.DictionaryEntry)current).Value;
				}
			}

			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		} 

    }
}
