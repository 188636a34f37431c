/*
 * Typed collection of SsoPermission objects on DataCollectionBase, keyed by Guid in the inherited
 * m_diction. Every access path runs CheckTimeStamp and OnAccess first: Guid, position,
 * case-insensitive name and enumeration. CreateMember turns data rows into members via the root's
 * factory, with status read from StampStatus, and Add creates new members. RummageTrashcan gives
 * trashed members as a read-only collection. This collection reports itself as an SSO member type
 * with checkout enabled.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class SsoPermissions : DataCollectionBase
	{			
		protected internal SsoPermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){   }
           #region Collection Base Indexer
	/// <summary>
	/// Unknown keys return null, or throw MemberDoesNotExistOrIsNotAccessibleException when the
	/// root's IndexerThrowsException is on.
	/// </summary>
	public SsoPermission this[System.Guid key]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			Object item = m_diction[key];
			if(item==null && this.Root().IndexerThrowsException) 	
				throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);				
			return (SsoPermission) item;
		}
	}
        /// <summary>
        /// With no order list, the position walks the dictionary's enumeration order. Otherwise it
        /// is an int key in m_orderlist that gives the Guid to look up. Out-of-range positions
        /// return null.
        /// </summary>
        public SsoPermission this[int Index]
        {
            get
            {
                int index=-1;
                SsoPermission obj = null;
                if (m_orderlist == null)
                {
                    SsoPermissionsEnumerator enu=GetEnumerator();
                    while(enu.MoveNext())
                    {
                        index++;
                        obj=enu.Current;
                        if(index==Index )
                            return obj;
                    }
                }
                else
                {
                    // Past the end of the order list, each member of m_diction that is not yet
                    // listed is appended with key equal to the current count. Example: one listed
                    // id and three members, so Index 2 adds keys 1 and 2 and returns the member at
                    // key 2.
                    if (Index >= m_orderlist.Count )
                    {
                        DataObjectBase m;
                        Guid id;
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            m = ((DataObjectBase)entry.Value);
                            id = m.Identification();
                            if (!m_orderlist.ContainsValue(id)) 
                                m_orderlist.Add(m_orderlist.Count, m.Identification());
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        Guid id;
                        id = m_orderlist[Index];
                        return this[id];
                    }
                }
                return null;
            }
        }
        public SsoPermissionsEnumerator GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new SsoPermissionsEnumerator(base.GetEnumerator());
	} 
        /// <summary>
        /// The result is a new read-only, parentless trash collection with this collection's root
        /// and where clause, so a refresh looks in the same place.
        /// </summary>
        public SsoPermissions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            SsoPermissions collection;
            collection = new SsoPermissions(null, true);
            collection.m_isTrash = true;
			collection.Root(this.Root());
            collection.m_WhereClause = this.m_WhereClause;

            foreach (DictionaryEntry item in this.m_trashcan)
            {
                SsoPermission obj = (SsoPermission)item.Value;
                if (obj != null)
                    collection.m_diction.Add(obj.Identification(), obj);
            }
            // The store is queried only when the m_trashcan cache is empty. What it returns is
            // cached back for later calls, and errors are logged rather than thrown.
            if (collection.Count == 0)
            {
                try
                {
                    collection.Refresh(true);
                    foreach (DataObjectBase item in collection)
                    {
                        this.m_trashcan[item.Identification()] = item;
                    }
                }
                catch (Exception ex)
                {
                    LOG.WriteError(ex);
                }
            }
            // No trash means a null result, not an empty collection.
            if (collection.Count == 0)
                return null;
             return collection;
        }
        #endregion
        #region Collection Name Indexer
	public SsoPermission this[string memberName]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();	
			SsoPermission obj = Name(memberName);
			if(obj == null && this.Root().IndexerThrowsException) 	throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);				
			return obj;
		}
		
	}
	
	public bool ContainsName(string name)
	{
		return (Name(name) != null);
	}
	
	/// <summary>
	/// Walks the members in enumeration order and returns the first whose upper-cased Name equals
	/// the upper-cased argument. Null names on either side do not match.
	/// </summary>
	private SsoPermission Name(string membername)
	{
            if (membername == null)
                return null;  
		SsoPermission dataObj =null;
		SsoPermissionsEnumerator iter = GetEnumerator();
		while(iter.MoveNext())
		{
			dataObj = iter.Current;
			if(dataObj != null && dataObj.Name != null && dataObj.Name.ToUpper().Equals(membername.ToUpper())) return dataObj;
		}
		return null;
	}	
        #endregion

        #region Base Abstract Methods Implementation

        public class SsoPermissionsEnumerator
	{
                IEnumerator baseEnumerator;
                public SsoPermissionsEnumerator(IEnumerator baseEnum)
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();
		}

		public SsoPermission Current
		{
			get
			{
                                object current = baseEnumerator.Current;
                                // Unwraps the DictionaryEntry produced by the base enumerator and
                                // casts its Value to SsoPermission.
                                return (SsoPermission)((DictionaryEntry)current).Value;
			}
		}

		public void Reset()
		{
			baseEnumerator.Reset();
		}
    }
    



        public override string ObjectType()
	{
		return "SsoPermission";
	}

        internal override string IdentificationColumn()
	{
		return "ID";
	}

        internal override bool IsSsoMember()
	{
		return true;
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
	/// The ID column text becomes the Guid. The factory object takes the row's values only if it is
	/// not valid yet and not checked out, so a loaded or checked-out instance is kept as is.
	/// </summary>
	protected internal override DataObjectBase CreateMember(DataRow dr)
	{
		Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
		SsoPermission obj = this.Root().Factory.CreateSsoPermission(id, this, this.IsReadOnly);
                if (obj != null && !obj.IsValid && !obj.IsCheckedout)
                obj.Refresh(dr);            
		try
		{
                    // StampStatus is converted to an int and then to EObjectStatus. A failure here
                    // or in InitStatus or PostInitialize is caught, and the object is returned
                    // without those steps.
                    EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                    obj.InitStatus(status);
                    obj.PostInitialize();
                }
                catch (Exception)
                {
                }
            return obj;
        }			

        #endregion

        #region Add Method

        public SsoPermission Add()
	{
		return this.Add(System.Guid.NewGuid());
	}
	
		/// <summary>
		/// Read-only collections throw CollectionIsReadOnlyException. Otherwise the factory's
		/// object is marked New, post-initialized and added, and a null from the factory returns
		/// null.
		/// </summary>
		public SsoPermission Add(System.Guid id)
	{
		OnAccess();	
		SsoPermission item = null;
		if(!this.IsReadOnly)
		{			
			SsoPermission obj = this.Root().Factory.CreateSsoPermission(id, this, this.IsReadOnly);
                        if (obj != null)
                        {
                            obj.InitStatus(EObjectStatus.New, true);
                            obj.PostInitialize();
                            AddMemberToCollection(obj);
                            item = obj;
                        }
                }
		else
			throw new CollectionIsReadOnlyException(this.ObjectType());			
                return item;
	}  
        #endregion

    }
}
