/*
 * Keeps a typed, in-memory collection of SsoPropertyDefinition objects on top of
 * DataCollectionBase. Members can be looked up by Guid key, by position or by name, without regard
 * to case. They can also be enumerated, created with Add, or gathered from the trashcan into a
 * separate read-only collection. CreateMember turns data rows into members through the root
 * factory. Add stamps each new member with the identification of the parent definition set, so a
 * parent must be present. The Guid and name indexers, GetEnumerator and RummageTrashcan call
 * CheckTimeStamp and then OnAccess before they read shared state.
 */
using System;
using System.Data.SqlClient;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Cryptographics;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	#region SsoPropertyDefinitions
    public class SsoPropertyDefinitions:DataCollectionBase
    {
        protected internal SsoPropertyDefinitions(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly)
		{}
		
		public SsoPropertyDefinition this [System.Guid key] 
		{
		    get
		    {
                CheckTimeStamp();
                OnAccess();
				object o = m_diction[key];
				// A missing key gives null, unless the root's IndexerThrowsException is set.
				if(o == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (SsoPropertyDefinition)o;
			}
		}
		public SsoPropertyDefinition this [int Index] 
		{ 
			get
			{
				// Starting at -1 makes the first member position 0.
				int count = -1;
				SsoPropertyDefinition current = null;
				
				//We don't support ordering, use the identifying way
				if (m_orderlist == null)
				{
					// With no order list, the position follows the enumeration of m_diction; an
					// out-of-range index returns null.
					foreach (SsoPropertyDefinition o in this)
					{
						count ++;
						current = o; 
						if (count == Index)
							return current;
					}
				}
				else
				{
					//the ordered list doesn't match the diction
					if(Index >= m_orderlist.Count)
					{
						// Dictionary members missing from the order list are appended at the next
						// free positions. With 2 ordered ids and 4 members, the missing two get
						// positions 2 and 3.
						foreach(System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid memberId = member.Identification();
							if (!m_orderlist.ContainsValue(memberId))
								m_orderlist.Add(m_orderlist.Count, member.Identification() );
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// The Guid indexer performs the final lookup and may throw under
						// IndexerThrowsException.
						return this[id];
					}
				}
				return null;

			}
		}

        
		public SsoPropertyDefinitionsEnumerator GetEnumerator()
		{
            CheckTimeStamp();
            OnAccess();
            return new SsoPropertyDefinitionsEnumerator(base.GetEnumerator());
		}
        
        public SsoPropertyDefinitions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash view is a parentless, read-only collection. It shares the root and the
            // where clause, so a refresh targets the same scope.
            SsoPropertyDefinitions o = new SsoPropertyDefinitions(null, true) ;
            o.m_isTrash = true;
            o.Root(this.Root());
            o.m_WhereClause = m_WhereClause;
            foreach (object entry in this.m_trashcan)
            {
                SsoPropertyDefinition t  = (SsoPropertyDefinition)((System.Collections.DictionaryEntry)entry).Value;
                if (t != null)
                    o.m_diction.Add(t.Identification(), t);
            }
            //If there were new added members we should initialize
            if (o.Count == 0)
            {
                // Nothing removed is held in memory, so the view is loaded by refresh. The loaded
                // members are stored back into this m_trashcan for later calls, and errors are
                // only logged.
                try
                {
                    o.Refresh(true);
                    foreach (DataObjectBase member in o)
                    {
                        this.m_trashcan[member.Identification()] = member;
                    }
                }
                catch (System.Exception exc)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(exc);
                }
            }
            // An empty result gives null.
            if (o.Count == 0)
                return null;
            return o;
        }

		public SsoPropertyDefinition this [string memberName] 
		{
		    get
		    {
                CheckTimeStamp();
                OnAccess();
				// The name lookup is a linear scan; a miss throws only when IndexerThrowsException
				// is set.
				SsoPropertyDefinition t = Name(memberName) ;
				if((t == null) && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return t;
			}
		}
		public bool ContainsName(string name)
		{
            // ContainsName uses the same scan as the name indexer but never throws on a miss.
            return !(Name(name) == null);
		}
		private SsoPropertyDefinition Name(string membername)
		{
			// A null name matches nothing.
			if(membername == null)
			    return null;
			SsoPropertyDefinition member = null;
			
			foreach(SsoPropertyDefinition item in this )
			{
				member = item;
				// Both sides are upper-cased, so "color" finds a member named "Color". The first
				// match in enumeration order wins, and members with a null Name are skipped.
				if(member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()) )
				{
					return member;
				}
			}
			return null;
		}

    
        public override string ObjectType()
        {
            return "SsoPropertyDefinition";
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

		internal SsoPropertyDefinitionSet Parent
		{
			get
			{
				// This cast throws if the parent is not an SsoPropertyDefinitionSet.
				return (SsoPropertyDefinitionSet)m_Parent;
			}
		}

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // The ID column text must parse as a Guid, or the call throws before the factory runs.
            Guid id =new Guid(dr[IdentificationColumn()].ToString());
            SsoPropertyDefinition o = this.Root().Factory.CreateSsoPropertyDefinition(id, this, IsReadOnly);
			// A valid or checked-out object is not overwritten from the row.
			if (o != null && !o.IsValid && !o.IsCheckedout)
				o.Refresh(dr);

            // Failures in status setup are swallowed, and the object is returned as it stands.
            try
            {
                EObjectStatus estatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                o.InitStatus(estatus, false);
                o.PostInitialize();
            }
            catch (Exception) { }
            return o;
        }

        
        public SsoPropertyDefinition Add()
		{
		    return Add(System.Guid.NewGuid()) ;
        }
        /// <summary>
        /// Adds a new member to the collection. Optionally specifies its yet not yet used identifier.
        /// </summary>
        /// <returns></returns>
        public SsoPropertyDefinition Add(Guid id)
        {
            OnAccess();
            SsoPropertyDefinition r = null ;
			// A read-only collection throws; a null factory result returns null.
			if(!IsReadOnly)
			{
                SsoPropertyDefinition o = this.Root().Factory.CreateSsoPropertyDefinition(id, this, IsReadOnly);

                if (o != null)
                {
                    o.InitStatus(EObjectStatus.New, true);
					// The new member takes its set ID from m_Parent, so Add on a collection
					// without a parent throws here.
					o.IDSsoPropertyDefinitionSet = m_Parent.Identification();
					o.PostInitialize();
                    AddMemberToCollection(o);
                    r = o;
                }
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return r;
        }


        #region "Enumerator"
        public class SsoPropertyDefinitionsEnumerator
        {
            IEnumerator baseEnumerator;

            public SsoPropertyDefinitionsEnumerator(IEnumerator baseEnum)
            {

                this.baseEnumerator = baseEnum;

            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoPropertyDefinition  Current
            {

                get
                {
                    object current = this.baseEnumerator.Current;
                    // Each enumerated item is a DictionaryEntry whose Value is the member.
                    return (SsoPropertyDefinition)((System.Collections.DictionaryEntry)current).Value;
                }
            }



            public void Reset()
            {

                this.baseEnumerator.Reset();
            }

        }
        #endregion
    }
    #endregion //SsoPropertyDefinitions

}
