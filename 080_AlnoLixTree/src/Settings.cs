/*
 * Typed collection of Setting objects built on DataCollectionBase, with members held in the
 * inherited m_diction keyed by Guid. Access by Guid, position or case-insensitive name first runs
 * CheckTimeStamp and OnAccess. Rows become members through the root's factory, with their status
 * taken from the StampStatus column. Settings can nest: a Setting can be the collection's parent,
 * and Add links a new child to it. RummageTrashcan exposes trashed members as a separate read-only
 * collection.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class Settings : DataCollectionBase
	{			
		protected internal Settings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){   }
           #region Collection Base Indexer
	/// <summary>
	/// A missing key gives null, unless the root's IndexerThrowsException flag makes it throw
	/// MemberDoesNotExistOrIsNotAccessibleException.
	/// </summary>
	public Setting this[System.Guid key]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			Object item = m_diction[key];
			if(item==null && this.Root().IndexerThrowsException) 	
				throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);				
			return (Setting) item;
		}
	}
        /// <summary>
        /// Without m_orderlist, the position counts along the dictionary's enumeration. With
        /// m_orderlist, the position is an int key there, which resolves to a Guid. Any position
        /// past the end gives null.
        /// </summary>
        public Setting this[int Index]
        {
            get
            {
                int index=-1;
                Setting obj = null;
                if (m_orderlist == null)
                {
                    SettingsEnumerator enu=GetEnumerator();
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
                    // Members not yet in the order list are appended in enumeration order under
                    // keys Count, Count+1 and so on. Example: two listed ids and four members, so
                    // Index 3 appends the other two as keys 2 and 3, and key 3 is returned.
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
        public SettingsEnumerator GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new SettingsEnumerator(base.GetEnumerator());
	} 
        /// <summary>
        /// Builds a read-only, parentless collection flagged as trash that shares this collection's
        /// root and where clause, then fills it from the m_trashcan cache.
        /// </summary>
        public Settings RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            Settings collection;
            collection = new Settings(null, true);
            collection.m_isTrash = true;
			collection.Root(this.Root());
            collection.m_WhereClause = this.m_WhereClause;

            foreach (DictionaryEntry item in this.m_trashcan)
            {
                Setting obj = (Setting)item.Value;
                if (obj != null)
                    collection.m_diction.Add(obj.Identification(), obj);
            }
            // Only an empty cache triggers a refresh from the store, and the members found are
            // cached back into m_trashcan. Errors are written to the log, not raised.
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
            // Callers get null, not an empty collection, when there is no trash.
            if (collection.Count == 0)
                return null;
             return collection;
        }
        #endregion
        #region Collection Name Indexer
	public Setting this[string memberName]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();	
			Setting obj = Name(memberName);
			if(obj == null && this.Root().IndexerThrowsException) 	throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);				
			return obj;
		}
		
	}
	
	public bool ContainsName(string name)
	{
		return (Name(name) != null);
	}
	
	/// <summary>
	/// Compares upper-cased names member by member and returns the first match. A null argument
	/// returns null right away, and members whose Name is null are skipped.
	/// </summary>
	private Setting Name(string membername)
	{
            if (membername == null)
                return null;  
		Setting dataObj =null;
		SettingsEnumerator iter = GetEnumerator();
		while(iter.MoveNext())
		{
			dataObj = iter.Current;
			if(dataObj != null && dataObj.Name != null && dataObj.Name.ToUpper().Equals(membername.ToUpper())) return dataObj;
		}
		return null;
	}	
        #endregion

        #region Base Abstract Methods Implementation

        public class SettingsEnumerator
	{
                IEnumerator baseEnumerator;
                public SettingsEnumerator(IEnumerator baseEnum)
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();
		}

		public Setting Current
		{
			get
			{
                                object current = baseEnumerator.Current;
                                // The base enumerator yields DictionaryEntry items, so Current
                                // unwraps and casts the Value to Setting.
                                return (Setting)((DictionaryEntry)current).Value;
			}
		}

		public void Reset()
		{
			baseEnumerator.Reset();
		}
    }
    



        public override string ObjectType()
	{
		return "Setting";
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
		return true;
	}

        /// <summary>
        /// Casts the stored parent to Setting, so it is meant for collections of child settings.
        /// Another parent type makes the cast throw.
        /// </summary>
        internal Setting Parent
	{
		get
		{
			return (Setting)m_Parent;
		}
	}
        		
	/// <summary>
	/// The ID column text is parsed into a Guid. The row is applied only to objects that are
	/// neither valid yet nor checked out, which leaves an already loaded or checked-out instance
	/// unchanged.
	/// </summary>
	protected internal override DataObjectBase CreateMember(DataRow dr)
	{
		Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
		Setting obj = this.Root().Factory.CreateSetting(id, this, this.IsReadOnly);
                if (obj != null && !obj.IsValid && !obj.IsCheckedout)
                obj.Refresh(dr);            
		try
		{
                    // The status is read from the row's StampStatus column as an int. A missing or
                    // non-numeric value throws inside the try, which skips InitStatus and
                    // PostInitialize, but the object is still returned.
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

        public Setting Add()
	{
		return this.Add(System.Guid.NewGuid());
	}
	
		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException, and a null from the factory
		/// returns null with nothing added.
		/// </summary>
		public Setting Add(System.Guid id)
	{
		OnAccess();	
		Setting item = null;
		if(!this.IsReadOnly)
		{			
			Setting obj = this.Root().Factory.CreateSetting(id, this, this.IsReadOnly);
                        if (obj != null)
                        {
                            obj.InitStatus(EObjectStatus.New, true);
                            // IDParentSetting is set before PostInitialize, so initialization
                            // already sees the link. It is set only when the parent's runtime type
                            // equals the new object's type.
                            if (this.m_Parent != null && obj.GetType() == m_Parent.GetType())
                                obj.IDParentSetting = this.m_Parent.Identification();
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
