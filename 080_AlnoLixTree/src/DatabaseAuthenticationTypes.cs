/*
 * Holds DatabaseAuthenticationType objects in a DataCollectionBase. It looks them up by Guid, by
 * position, by case-insensitive name and by EDatabaseAuthenticationType. The name indexer reduces
 * to the enumerator walk in Name, the enum indexer reduces to the Guid indexer, and the position
 * indexer uses the order list when one exists. Members come from database rows through
 * CreateMember or are created new through Add, both through the root's factory. RummageTrashcan
 * returns trashed members as a separate read-only collection, or null when none are found.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools.Cache;
using AlnoLix.Tools.Transaction;
using AlnoLix.Tools.Search;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{	
	/// <summary>
	/// Implements the Collection Class for the DatabaseAuthenticationType Type.
	/// Contains the Type to Authenticate against a database
	/// </summary>
	public class DatabaseAuthenticationTypes: DataCollectionBase
	{
        // Constructors
        /// Hidden New Constructor
        protected internal DatabaseAuthenticationTypes(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
		
		
		/// <summary>
		/// Looks a member up by Guid. A missing key gives null unless the root's
		/// IndexerThrowsException flag is set.
		/// </summary>
		public DatabaseAuthenticationType this[System.Guid key]
		{
			get	
			{	
                CheckTimeStamp();
                OnAccess();
                object tempKey = m_diction[key];
                if (tempKey == null)
                {
                    if (this.Root().IndexerThrowsException)
                    { throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key); }
                }
                return (DatabaseAuthenticationType)tempKey;
			}
		}
		
		
		/// <summary>
		/// Without an order list, this walks the enumerator and counts. With one, it maps the
		/// position to a Guid and defers to the Guid indexer. A position past the end returns null.
		/// </summary>
		public DatabaseAuthenticationType this[Int32 Index]
		{
			get	
			{ 	
                int i = -1;
                DatabaseAuthenticationType entry = null;
                if (m_orderlist == null)
                {
				    DatabaseAuthenticationTypesEnumerator pEnum = GetEnumerator();
				    while (pEnum.MoveNext())
				    {
					    i += 1;
					    entry = pEnum.Current;
					    if (i == Index)
                        {
                            return entry;
                        }
				    }
				}
                else
                {
                    // Members not yet in the order list are appended under keys equal to the
                    // list's current count. Example: with a list of 1 and 3 members, position 2
                    // appends keys 1 and 2 in dictionary order.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (System.Collections.DictionaryEntry keypair in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)keypair.Value;
                            System.Guid id = member.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                        
                    }
                    // Tested after the append, since the list may have grown enough to cover the
                    // position.
                    if (Index < m_orderlist.Count)
                    {
                        System.Guid key = m_orderlist[Index];
                        return this[key];
                    }
                }
				return null;
			}
		}
        
        /// GetEnumerator
        public DatabaseAuthenticationTypesEnumerator GetEnumerator()
        {
            // The wrapper yields members in the dictionary's enumeration order.
            CheckTimeStamp();
            OnAccess();
            return new DatabaseAuthenticationTypesEnumerator(base.GetEnumerator());
        }
        
        /// Rummage through the Trashcan and put all the items back in a collection
        public DatabaseAuthenticationTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash collection is read-only and has no parent, but it shares this collection's
            // root and where clause.
            DatabaseAuthenticationTypes tmp = new DatabaseAuthenticationTypes(null, true);
            tmp.m_isTrash = true;
            tmp.Root(Root());
            tmp.m_WhereClause = m_WhereClause;
            foreach (System.Collections.DictionaryEntry dictionEntry in m_trashcan)
            {
                DatabaseAuthenticationType tmpValue = (DatabaseAuthenticationType)dictionEntry.Value;
                if (tmpValue != null)
                {
                    tmp.m_diction.Add(tmpValue.Identification(), tmpValue);
                }
            }
            if (tmp.Count == 0)
            {
                // not a single one is left in the trashcan, so get from the database
                try
                {
                    tmp.Refresh(true);
                    foreach (DataObjectBase entry in tmp)
                    {
                        // put all the result in the trashcan to make it faster next time
                        m_trashcan[entry.Identification()] = entry;
                    }
                }
                catch (System.Exception e)
                {
                    // A failing reload is only logged, so the caller sees null just as for an
                    // empty trashcan.
                    Log.LOG.WriteError(e);
                }
            }
            if (tmp.Count == 0)
            { return null; }
            else
            { return tmp; }
        }
		
		/// <summary>
		/// access to the list by name.
		/// Returns 'null' if membername doesn't exist.</summary>
		public DatabaseAuthenticationType this[string memberName]
		{
			// A null result from Name throws only when the root's IndexerThrowsException flag is
			// set. A null memberName counts as not found.
			get	
			{ 	
                CheckTimeStamp();
                OnAccess();
                DatabaseAuthenticationType obj = Name(memberName);
                if (obj == null)
                {
                    if (this.Root().IndexerThrowsException)
                    { throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName); }
                }
				return obj; 
			}
		}
		
        /// Check whether a member with the specified Name exists in the collection
        public bool ContainsName(string name)
        {
            // ContainsName goes straight to Name and never throws for a missing member, whatever
            // the root's flag is.
            return (Name(name) != null);
        }

		/// <summary>
		/// Linear, first-match search that compares upper-cased copies of both names under the
		/// current culture, so "abc" matches "ABC". Members with a null Name are skipped.
		/// </summary>
		private DatabaseAuthenticationType Name(string membername)
		{
            if (membername == null) { return null; }
			DatabaseAuthenticationType entry = null;
			DatabaseAuthenticationTypesEnumerator pEnum = GetEnumerator();
			
			while (pEnum.MoveNext())
			{
				entry = pEnum.Current;
				if ((entry != null) && (entry.Name != null) && (entry.Name.ToString().ToUpper().Equals(membername.ToUpper())))
					return entry;
			}
			return null;
		}

		/// <summary>
		/// Access to list by enumerated type.
		/// Returns 'null' if enum doesn't exist.</summary>
		public DatabaseAuthenticationType this[EDatabaseAuthenticationType enumKey]
		{
			get
			{
                // Maps the enum value to its Guid through GetEnumID and reuses the Guid indexer,
                // so a missing member follows the same null-or-throw rule.
                System.Guid UniqueID = DatabaseAuthenticationType.GetEnumID(enumKey);
                return this[UniqueID];
			}
		}

        public override string ObjectType()
        {
            return "DatabaseAuthenticationType";
        }
        /// <summary>
        /// CreateMember reads each member's Guid from the column named here.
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
            return false;
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // Text in the ID column that is not a Guid throws FormatException before the factory
            // is asked for the object.
            System.Guid tempID = new System.Guid(dr[IdentificationColumn()].ToString());
            DatabaseAuthenticationType newObj = this.Root().Factory.CreateDatabaseAuthenticationType(tempID, this, IsReadOnly);
            if (newObj != null)
            {
                // A row refreshes the object only when it is neither valid nor checked out, which
                // leaves loaded state untouched.
                if (!newObj.IsValid)
                {
                    if (!(newObj.IsCheckedout))
                    {
                        newObj.Refresh(dr);
                    }
                }
            }
            try
            {
                // Every member built here is initialised with EObjectStatus value 0, whatever the
                // row holds. Exceptions from InitStatus or PostInitialize are swallowed, and the
                // object is returned anyway.
                EObjectStatus tmpStatus = 0;
                newObj.InitStatus(tmpStatus, false);
                newObj.PostInitialize();
            }
            catch (System.Exception)
            {
            }
            return newObj;
        }

        /// <summary>
        /// Add a new object to the collection and return a pointer to it.
        /// </summary>
        public DatabaseAuthenticationType Add() { return Add(System.Guid.NewGuid()); }
        /// <summary>
        /// Marks the factory's object New and runs PostInitialize before it joins the collection. A
        /// null from the factory returns null.
        /// </summary>
        public DatabaseAuthenticationType Add(System.Guid id)
        {
            OnAccess();
            DatabaseAuthenticationType entry = null;
            if (!(IsReadOnly))
            {
                DatabaseAuthenticationType newDatabaseAuthenticationType = this.Root().Factory.CreateDatabaseAuthenticationType(id, this, IsReadOnly);
                if (newDatabaseAuthenticationType != null)
                {
                    newDatabaseAuthenticationType.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    newDatabaseAuthenticationType.PostInitialize();
                    AddMemberToCollection(newDatabaseAuthenticationType);
                    entry = newDatabaseAuthenticationType;
                }
            }
            else
            {
                // A read-only collection throws here instead of returning null.
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return entry;
        }
        /// <summary>
        /// Each underlying Current is a DictionaryEntry, and its Value is cast to
        /// DatabaseAuthenticationType.
        /// </summary>
        public class DatabaseAuthenticationTypesEnumerator
        {
            private IEnumerator baseEnumerator;

            public DatabaseAuthenticationTypesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public DatabaseAuthenticationType Current
            {
                get
                {
                    object temp = baseEnumerator.Current;
                    return (DatabaseAuthenticationType)((System.Collections.DictionaryEntry)temp).Value;
                }
            }
            public void Reset() { baseEnumerator.Reset(); }
        }
	}
}
