/*
 * Typed collection of SettingType objects built on DataCollectionBase, with members kept in the
 * inherited m_diction keyed by Guid. Lookups by Guid, position, case-insensitive name or
 * ESettingType value all run CheckTimeStamp and OnAccess before reading. CreateMember turns data
 * rows into members through the root's factory, and Add creates new ones. RummageTrashcan returns
 * a separate read-only collection of trashed members.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class SettingTypes : DataCollectionBase
	{			
		protected internal SettingTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){   }
           #region Collection Base Indexer
	/// <summary>
	/// A missing key yields null, or MemberDoesNotExistOrIsNotAccessibleException when the root's
	/// IndexerThrowsException flag is set.
	/// </summary>
	public SettingType this[System.Guid key]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			Object item = m_diction[key];
			if(item==null && this.Root().IndexerThrowsException) 	
				throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);				
			return (SettingType) item;
		}
	}
        /// <summary>
        /// Without an order list, the position follows the dictionary's enumeration order. With
        /// one, the position is an int key into m_orderlist, which maps to a Guid. Positions past
        /// the end return null.
        /// </summary>
        public SettingType this[int Index]
        {
            get
            {
                int index=-1;
                SettingType obj = null;
                if (m_orderlist == null)
                {
                    SettingTypesEnumerator enu=GetEnumerator();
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
                    // When the position is past the order list, every member of m_diction not yet
                    // listed is appended under the next free int key. Example: three listed ids
                    // and five members, so Index 4 appends the other two as keys 3 and 4, then
                    // returns the member at key 4 through the Guid indexer.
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
        public SettingTypesEnumerator GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new SettingTypesEnumerator(base.GetEnumerator());
	} 
        /// <summary>
        /// The trash view has no parent and is read-only, but it shares this collection's root and
        /// where clause so a refresh queries the same scope.
        /// </summary>
        public SettingTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            SettingTypes collection;
            collection = new SettingTypes(null, true);
            collection.m_isTrash = true;
			collection.Root(this.Root());
            collection.m_WhereClause = this.m_WhereClause;

            foreach (DictionaryEntry item in this.m_trashcan)
            {
                SettingType obj = (SettingType)item.Value;
                if (obj != null)
                    collection.m_diction.Add(obj.Identification(), obj);
            }
            // Only when the m_trashcan cache gave nothing is the view refreshed from the store.
            // The loaded members are written back into m_trashcan so the next call uses the cache,
            // and a failure is logged instead of thrown.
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
            // An empty trash is reported as null, not as an empty collection.
            if (collection.Count == 0)
                return null;
             return collection;
        }
        #endregion
        #region Collection Name Indexer
	public SettingType this[string memberName]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();	
			SettingType obj = Name(memberName);
			if(obj == null && this.Root().IndexerThrowsException) 	throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);				
			return obj;
		}
		
	}
	
	public bool ContainsName(string name)
	{
		return (Name(name) != null);
	}
	
	/// <summary>
	/// Linear scan in enumeration order comparing upper-cased names, so the first case-insensitive
	/// match wins. A null name, or a member with a null Name, never matches.
	/// </summary>
	private SettingType Name(string membername)
	{
            if (membername == null)
                return null;  
		SettingType dataObj =null;
		SettingTypesEnumerator iter = GetEnumerator();
		while(iter.MoveNext())
		{
			dataObj = iter.Current;
			if(dataObj != null && dataObj.Name != null && dataObj.Name.ToUpper().Equals(membername.ToUpper())) return dataObj;
		}
		return null;
	}	
        #endregion

        #region Enum Indexer
	/// <summary>
	/// GetEnumID turns the enum value into a Guid, so this behaves exactly like the Guid indexer,
	/// including its exception rule.
	/// </summary>
	public SettingType this[ESettingType enumKey]
	{
		get
		{
			Guid id = SettingType.GetEnumID(enumKey);
			return this[id];
		}
	}
        #endregion
        #region Base Abstract Methods Implementation

        public class SettingTypesEnumerator
	{
                IEnumerator baseEnumerator;
                public SettingTypesEnumerator(IEnumerator baseEnum)
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();
		}

		public SettingType Current
		{
			get
			{
                                object current = baseEnumerator.Current;
                                // Each base item is a DictionaryEntry, and its Value is cast, so
                                // the dictionary must hold only SettingType values.
                                return (SettingType)((DictionaryEntry)current).Value;
			}
		}

		public void Reset()
		{
			baseEnumerator.Reset();
		}
    }
    



        public override string ObjectType()
	{
		return "SettingType";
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
		return false;
	}
        		
	/// <summary>
	/// The Guid is parsed from the text of the ID column. The factory's object takes the row's
	/// values only when it is not yet valid and not checked out, so an object that is already valid
	/// or checked out keeps its state.
	/// </summary>
	protected internal override DataObjectBase CreateMember(DataRow dr)
	{
		Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
		SettingType obj = this.Root().Factory.CreateSettingType(id, this, this.IsReadOnly);
                if (obj != null && !obj.IsValid && !obj.IsCheckedout)
                obj.Refresh(dr);            
		try
		{
                    // Setting types get the default status value instead of one read from the row.
                    // Any exception from status setup or PostInitialize is caught, and the object
                    // is still returned.
                    EObjectStatus status = default(EObjectStatus);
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

        public SettingType Add()
	{
		return this.Add(System.Guid.NewGuid());
	}
	
		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException. Otherwise the member is
		/// marked New, post-initialized and added, and a null from the factory makes the method
		/// return null without adding anything.
		/// </summary>
		public SettingType Add(System.Guid id)
	{
		OnAccess();	
		SettingType item = null;
		if(!this.IsReadOnly)
		{			
			SettingType obj = this.Root().Factory.CreateSettingType(id, this, this.IsReadOnly);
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
