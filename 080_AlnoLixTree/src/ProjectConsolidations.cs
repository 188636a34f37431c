namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.Collections;

    using AlnoLix.ServerAPI;
	
	using AlnoLix.ServerAPI.Connection;
	using AlnoLix.ServerAPI.Settings;
	using AlnoLix.ServerAPI.Database;
	 
	using Database = AlnoLix.ServerAPI.Database;
	using AlnoLix.Settings;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Xml;
	
	using AlnoLix.ServerAPI.Security;
	using AlnoLix.ServerAPI.Security.Authorization;
	
	
    public class ProjectConsolidations: DataCollectionBase
    {
		protected internal ProjectConsolidations(DataObjectBase Parent, bool ReadOnly) 
			: base(Parent, ReadOnly)
		{}
		
		/// <summary>
		/// Returns the data object for the given key. If the object is not part
		/// of the collection, null is returned or, if the indexer is set to throw,
		/// an exception is thrown.
		/// </summary>
        public ProjectConsolidation this[System.Guid key]
		{
			get
			{
				// The time stamp is checked before the lookup so a stale collection is reloaded
				// first.
				CheckTimeStamp();
				OnAccess();					
				
				object o = m_diction[key];
				// A missing key returns null unless the Root is set to make indexers throw.
				if (o == null && this.Root().IndexerThrowsException)
				{
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}					
				
				return (ProjectConsolidation)o;
			}
		}

		/// <summary>
		/// The key or index position of the object that the user needs.
		/// </summary>
		public ProjectConsolidation this[int Index]
		{
			get
			{
				int i = -1;
				ProjectConsolidation tmp = null;
				// Without an order list, the position follows the dictionary enumeration order.
				if (m_orderlist == null)
				{
					ProjectConsolidationsEnumerator en = GetEnumerator();
					while(en.MoveNext())
					{
						i++;
						tmp = en.Current;
						if(i == Index)
						{
							return tmp;
						}
					}
				}
				else
				{
					// If the order list is short, members not yet in it are appended in dictionary
					// order, so they get positions after the listed ones.
					if (Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase obj = (DataObjectBase) entry.Value;
							Guid id = obj.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
							}
						}
					}
                    if (Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						// Goes through the Guid indexer, so a listed ID missing from the
						// dictionary can throw if indexers are set to throw.
						return this[key];
					}			
				}
				return null;
			}
		}		

		/// <summary>
		/// Returns the enumerator for ProjectConsolidations
		/// </summary>
		/// <returns></returns>
		public ProjectConsolidationsEnumerator GetEnumerator()
		{
			CheckTimeStamp();

			OnAccess();	
			return new  ProjectConsolidationsEnumerator(base.GetEnumerator());
		}

        /// <summary>
		/// Create and get a subset of the trash can with the collection's where clause.
		/// </summary>
		/// <returns>ProjectConsolidations collection</returns>
		public ProjectConsolidations RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();	
			
			// A separate read-only collection flagged as trash shares this Root and where clause,
			// so Refresh reads deleted rows with the same filter.
			ProjectConsolidations Col = new  ProjectConsolidations(null, true);
			Col.m_isTrash = true;
			Col.Root(this.Root());
			Col.m_WhereClause = m_WhereClause;
			
			//check collection items first
			foreach(System.Collections.DictionaryEntry entry in m_trashcan)
			{
                ProjectConsolidation member = (ProjectConsolidation)entry.Value;
				if (member != null)
				{
					Col.m_diction.Add(member.Identification(), member);
				}
			}
			
			//check if there are not cached elements
			if(Col.Count == 0)
			{
				try
				{
					//This will refresh and add to cache
					Col.Refresh(true);
					
					//Move the trash to the trashcan
					foreach(DataObjectBase member in Col)
					{
                        m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception ex)
				{
					// Load errors are only logged; the caller then gets null as if the trash were
					// empty.
					Log.LOG.WriteError(ex);
				}
			}

            if (Col.Count == 0)
            {
                // An empty trash gives null, not an empty collection.
                return null;
            }
			return Col;
		}

		/// <summary>
		/// The key or index position of the project consolidations with the given name		
		/// </summary>
		public ProjectConsolidation this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				ProjectConsolidation obj = Name(memberName);
				
				if (obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}					

				return obj;
			}
		}

        /// <summary>
        /// checks if a project consolidation with the given name exists in the collection.
        /// </summary>
        /// <param name="name">name to find</param>
        /// <returns>true - if a member with the name exists</returns>
        public bool ContainsName(string name)
        {
            return Name(name) != null;
        }

        /// <summary>
        /// the project consolidation object with the given member name.
        /// </summary>
        /// <param name="membername">member name to find</param>
        /// <returns>ProjectConsolidation wiht the name</returns>
        private ProjectConsolidation Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }

            ProjectConsolidation member = null;
            ProjectConsolidationsEnumerator en = GetEnumerator();
            while (en.MoveNext())
            {
                member = en.Current;
                // Names compare without regard to case through ToUpper; the first match in
                // enumeration order wins.
                if (member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return member;
                }
            }
            return null;
        }

        public override string ObjectType()
		{
            return "ProjectConsolidation";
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

		
		internal ApplicationBookingStore Parent
		{
			get
			{
				return (ApplicationBookingStore)m_Parent;
			}
		}
		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
            Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
            ProjectConsolidation obj = this.Root().Factory.CreateProjectConsolidation(id, this, IsReadOnly);
			
			//Init data members
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
			{	
				obj.Refresh(dr);
			}
            try
            {
                // A missing or bad StampStatus column is ignored, which also skips PostInitialize.
                EObjectStatus tmpStatus = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(tmpStatus, false);
                obj.PostInitialize();
            }
            catch (System.Exception)
            {
            }
            return obj;
        }

        /// <summary>
        /// Adds a new member with the current application booking store as parent object
        /// </summary>
        /// <returns>New ProjectConsolidation</returns>
        public ProjectConsolidation Add()
        {
            return Add(System.Guid.NewGuid());
        }

        /// <summary>
        /// Adds a new member with the current application booking store as parent object
        /// </summary>
        /// <param name="id">the new ProjectConsolidation will have this id </param>
        /// <returns>New ProjectConsolidation</returns>
        public ProjectConsolidation Add(System.Guid id)
		{
			OnAccess();
            ProjectConsolidation tmp = null;
			if(!IsReadOnly)
			{
				ProjectConsolidation defObj = this.Root().Factory.CreateProjectConsolidation(id, this, IsReadOnly);
				if (defObj != null) 
				{
					//Load all propertys with default values
					defObj.InitStatus(EObjectStatus.New, true);	
					// The new consolidation takes the parent collection's ID, so m_Parent must be
					// set; a collection made with a null parent fails here.
					defObj.IDApplicationBookingStore = this.m_Parent.Identification();
                    defObj.PostInitialize();
					AddMemberToCollection(defObj);
					tmp = defObj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return tmp;
		}

        /// <summary>
        /// project consolidations enumerator.
        /// </summary>
        public class ProjectConsolidationsEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public ProjectConsolidationsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary>
            /// Advances to the next element of the collection.
            /// </summary>
            /// <returns></returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Gets the current element in the collection.
            /// </summary>
            public ProjectConsolidation Current
            {
                get
                {
                    object pValue = baseEnumerator.Current;
                    return (ProjectConsolidation)((System.Collections.DictionaryEntry)pValue).Value;
                }
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before
            /// the first element in the collection.
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }

        }
    }
}
