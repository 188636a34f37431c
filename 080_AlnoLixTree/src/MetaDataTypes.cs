using System;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Represents a collection of metadata types
    /// </summary>
    public class MetaDataTypes : DataCollectionBase
	{
		// construction
		#region internal MetaDataTypes(DataObjectBase Parent, bool ReadOnly)
        /// <summary>
        /// Constructor
        /// </summary>
		protected internal MetaDataTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}
		#endregion

		// element access
        #region public MetaDataType this[Guid key]
        /// <summary>
        /// Gets the metadata object with the given GUID
        /// </summary>
		public MetaDataType this[Guid key] 
		{
			get 
			{	
				// The timestamp check and access hook run before the lookup, so a stale or
				// not-yet-loaded collection is brought up to date first.
				CheckTimeStamp();
				OnAccess();
				// search in the dictionary
				object obj = m_diction[key];
				// A missing key gives null unless the root is set to throw, so callers must handle
				// both outcomes depending on that root setting.
				if ((obj == null) && this.Root().IndexerThrowsException) 
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				} 
				else 
				{
					return (MetaDataType)obj;
				}
			}
		}
		#endregion
		#region public MetaDataType this[int Index]
        /// <summary>
        /// Gets the metadata object from its number
        /// </summary>
		public MetaDataType this[int Index] {
			get
			{
				// The count starts at -1 so that the first MoveNext makes it 0 and Index counts
				// from zero. An Index past the end falls through and returns null.
				int count = -1;
				MetaDataType DWobj = null;

				// Without an order list, the position follows the enumeration order of the
				// dictionary, which can change when members are added or removed.
				if (m_orderlist == null) 
				{
					MetaDataTypesEnumerator myEnumerator = GetEnumerator();
					while (myEnumerator.MoveNext()) 
					{
						count++;
						DWobj = myEnumerator.Current;
						if (count == Index) 
						{
							return DWobj;
						}
					}
				}
				// getting inefficient - create a fixed ordered array list with the values of this dictionary
				else 
				{
					// The order list is only extended when the requested Index is beyond it.
					// Existing positions keep their ids, and new members get the next free
					// numbers.
					if (Index >= m_orderlist.Count) 
					{
						foreach (System.Collections.DictionaryEntry de in m_diction) 
						{
							DataObjectBase obj = (DataObjectBase)de.Value; 
							Guid id = obj.Identification();
							// This skips ids that already have a position, so a member is never
							// listed twice. For example, with 3 listed ids and 5 members, only the
							// 2 new ones are added, at positions 3 and 4.
							if (!m_orderlist.ContainsValue(id)) 
							{
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
							}
						}
					}
					// The check is repeated because the extension may still not reach Index. In
					// that case the method returns null instead of throwing.
					if (Index < m_orderlist.Count)
					{
						Guid MetaDataTypeId = m_orderlist[Index];
						// The lookup goes through the Guid indexer, so a listed id that is no
						// longer in the dictionary can throw, depending on the root's
						// IndexerThrowsException.
						return this[MetaDataTypeId];
					}
				}
				return null;
			}
		}
		#endregion
		#region public MetaDataTypesEnumerator GetEnumerator()
        /// <summary>
        /// Gets an object to enumerate the object list
        /// </summary>
		public MetaDataTypesEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			// return a foreach enumerator
			return new MetaDataTypesEnumerator(base.GetEnumerator());
		}
		#endregion
		#region public MetaDataTypes RummageTrashcan()
        /// <summary>
        /// Gets the deleted items stored in the trashcan
        /// </summary>
        public MetaDataTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash collection has no parent and is read-only. It shares this root and where
			// clause so that Refresh loads the same scope.
			MetaDataTypes trash = new MetaDataTypes(null,true);
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause = m_WhereClause;

			// Null entries in the trashcan are skipped, so the result holds only real objects.
			foreach (System.Collections.DictionaryEntry de in m_trashcan)
			{
				MetaDataType obj = (MetaDataType) de.Value;				  
				if (null != obj)
				{
					trash.m_diction.Add(obj.Identification(), obj);
				}
			}
			
			// The database is only queried when the in-memory trashcan is empty. The loaded
			// objects are cached back into m_trashcan so the next call skips the query.
			if (0 == trash.Count)
			{
				// if trashcan object is empty, fill it!
				try
				{
					trash.Refresh(true);
					foreach (MetaDataType obj in trash)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch (Exception exc)
				{
					// A failed load is logged and swallowed, so the caller sees it as no deleted
					// items.
					AlnoLix.Tools.Log.LOG.WriteError(exc);
				}
			}
			
			// An empty trash is returned as null, not as an empty collection.
			if (0 == trash.Count)
			{
				return null;
			}

			return trash;
		}
		#endregion
		#region public MetaDataType this[string memberName]
        /// <summary>
        /// Gets the metadata object with the given name
        /// </summary>
        public MetaDataType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				MetaDataType DWobj = Name(memberName);
				// Whether a missing name throws or returns null depends on the root's
				// IndexerThrowsException, the same as for the Guid indexer.
				if ((null == DWobj) && (this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				}
			
				return DWobj;
			}
		}
		#endregion
		#region public bool ContainsName(string name)
        /// <summary>
        /// Gets a value to determine if the collection contains a member with the given name
        /// </summary>
        public bool ContainsName(string name)
		{
			return (this.Name(name) != null);
		}
		#endregion
		#region private MetaDataType Name(string memberName)
        /// <summary>
        /// Gets the metadata object with the given name
        /// </summary>
        private MetaDataType Name(string membername)
		{
			// A null name never matches anything, and the Guid indexer is not consulted.
			if (null == membername) 
			{
				return null;
			}

			MetaDataType mymember = null;

			MetaDataTypesEnumerator myEnumerator = GetEnumerator();
			while (myEnumerator.MoveNext()) 
			{
				mymember = myEnumerator.Current;
				// The match ignores case through ToUpper, and the first match in enumeration order
				// wins. Members with a null name are skipped.
				if (mymember != null && mymember.Name != null && mymember.Name.ToUpper().Equals(membername.ToUpper())) 
				{
					return mymember;
				}					
			}

			return null;
		}
		#endregion
        #region public MetaDataType this[EMetaDataType enumKey]
        /// <summary>
        /// Gets the metadata object with the given enum value
        /// </summary>
        public MetaDataType this[EMetaDataType enumKey]
        {
            get
            {
                // convert enum to guid id for the internal dictionary (metadata types are part of the tree)
                Guid key = MetaDataType.GetEnumID(enumKey);
                return this[key];
            }
        }
        #endregion

		#region public override string ObjectType()
		public override string ObjectType()
		{
			return "MetaDataType";
		}
		#endregion
		#region internal override string IdentificationColumn()
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		#endregion
		#region internal override bool IsSsoMember()
		internal override bool IsSsoMember()
		{
			return false;
		}
		#endregion
		#region internal override bool MultipleParentType()
		internal override bool MultipleParentType()
		{
			return true;
		}
		#endregion
		#region internal override bool CheckoutEnabled()
		internal override bool CheckoutEnabled()
		{
			return false;
		}
		#endregion
		#region protected internal override DataObjectBase CreateMember(DataRow dr)
        /// <summary>
        /// Appends a new loaded metadata object to the collection
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			MetaDataType ret = this.Root().Factory.CreateMetaDataType(id, this, IsReadOnly);
			// Row data is only applied to an object that is not valid yet and not checked out, so
			// a cached or locally edited instance is not overwritten.
			if ((null != ret) && (!ret.IsValid) && (!ret.IsCheckedout))
			{
				ret.Refresh(dr);
			}

			try
			{
				// Every loaded row is marked valid. Exceptions from initialisation are ignored, so
				// the member is returned even if PostInitialize fails.
				EObjectStatus status = EObjectStatus.New;                // memorize as valid object
				ret.InitStatus(status, false);
				ret.PostInitialize();
			}
			catch (Exception) { }

			return ret;
		}
		#endregion

		// methods
        #region public MetaDataType Add()
        /// <summary>
        /// Creates a new object of the collection 
        /// </summary>
        public MetaDataType Add()
        {
            return Add(Guid.NewGuid());
        }
		#endregion
        #region public MetaDataType Add(Guid id)
        /// <summary>
        /// Creates a new object of the collection with the given GUID
        /// </summary>
        public MetaDataType Add(Guid id)
		{
			OnAccess();
			MetaDataType DWobj = null;
			// Adding to a read-only collection throws instead of returning null. A null from the
			// factory is passed on without being added.
			if (!IsReadOnly)
			{                
                DWobj = this.Root().Factory.CreateMetaDataType(id, this, IsReadOnly);
				
				if (DWobj != null) 
				{
					// The status must be New before PostInitialize and before adding, so that the
					// object counts as unsaved when it joins the collection.
					DWobj.InitStatus(EObjectStatus.New, true);
					DWobj.PostInitialize();
					AddMemberToCollection(DWobj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}

			return DWobj;
		}
		#endregion

        #region public class MetaDataTypesEnumerator   -   foreach enumerator
        /// <summary>
		/// Represents an enumerator for foreach loops in the client code
		/// </summary>
		public class MetaDataTypesEnumerator {
			
			private System.Collections.IEnumerator baseEnumerator;
		
			public MetaDataTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{	
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return this.baseEnumerator.MoveNext();
			}

			public MetaDataType Current {
				get {
					object current = this.baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items. Only their Value is
					// exposed, cast to MetaDataType.
					return (MetaDataType) (((System.Collections.DictionaryEntry) current).Value);
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
