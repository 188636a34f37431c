/*
 * Keeps a typed, in-memory collection of SsoManualUserRole objects on top of DataCollectionBase.
 * Members can be looked up by Guid key or by position, enumerated as typed values, created with
 * Add, or gathered from the trashcan into a separate read-only collection. Rows become members
 * through CreateMember, which asks the root factory for the object and fills it from the row. Add
 * links a new member to the collection's parent when that parent is an SsoManualUser or an
 * SsoRole. The Guid indexer, GetEnumerator and RummageTrashcan call CheckTimeStamp and then
 * OnAccess before they read m_diction or m_trashcan.
 */
using System;
using System.Data.SqlClient;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Cryptographics;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	#region SsoManualUserRoles
    public class SsoManualUserRoles:DataCollectionBase
    {
        protected internal SsoManualUserRoles(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly)
		{}
		
		public SsoManualUserRole this [System.Guid key] 
		{
		    get
		    {
                CheckTimeStamp();
                OnAccess();
				object o = m_diction[key];
				// A missing key gives null, unless the root's IndexerThrowsException is set; then
				// it throws instead.
				if(o == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (SsoManualUserRole)o;
			}
		}
		public SsoManualUserRole this [int Index] 
		{ 
			get
			{
				// Starting at -1 lets the first increment give position 0.
				int count = -1;
				SsoManualUserRole current = null;
				
				//We don't support ordering, use the identifying way
				if (m_orderlist == null)
				{
					// With no order list, the position is counted along the enumeration of
					// m_diction. An index that is out of range falls through and returns null.
					foreach (SsoManualUserRole o in this)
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
						// The order list is shorter than the requested index, so the ids of
						// dictionary members it lacks are appended at the next free positions. For
						// example, 3 ordered ids and 5 members give the two missing ids positions
						// 3 and 4, so Index 4 then resolves.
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
						// The lookup goes through the Guid indexer, so it can throw under
						// IndexerThrowsException.
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;

			}
		}

        
		public SsoManualUserRolesEnumerator GetEnumerator()
		{
            CheckTimeStamp();
            OnAccess();
            return new SsoManualUserRolesEnumerator(base.GetEnumerator());
		}
        
        public SsoManualUserRoles RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash view has no parent and is read-only. It shares this collection's root and
            // where clause, so a refresh selects the same scope.
            SsoManualUserRoles o = new SsoManualUserRoles(null, true) ;
            o.m_isTrash = true;
            o.Root(this.Root());
            o.m_WhereClause = m_WhereClause;
            // Only non-null trashcan entries are copied, keyed by their identification.
            foreach (object entry in this.m_trashcan)
            {
                SsoManualUserRole t  = (SsoManualUserRole)((System.Collections.DictionaryEntry)entry).Value;
                if (t != null)
                    o.m_diction.Add(t.Identification(), t);
            }
            //If there were new added members we should initialize
            if (o.Count == 0)
            {
                // Nothing removed is held in memory, so the view is loaded by refresh. Each loaded
                // member is then stored in this m_trashcan, so later calls find it without
                // reloading. Any failure is logged rather than thrown.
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
            // An empty trash view is returned as null, not as an empty collection.
            if (o.Count == 0)
                return null;
            return o;
        }


    
        public override string ObjectType()
        {
            return "SsoRoleAuthenticationObj";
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

		internal DataObjectBase Parent
		{
			get
			{
				return m_Parent;
			}
		}

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // The ID column is parsed from its text, so a value that is not a Guid throws here,
            // before the factory is called.
            Guid id =new Guid(dr[IdentificationColumn()].ToString());
            SsoManualUserRole o = this.Root().Factory.CreateSsoManualUserRole(id, this, IsReadOnly);
			// The object is filled from the row only when it is not valid and not checked out, so
			// a checked-out object keeps its local edits.
			if (o != null && !o.IsValid && !o.IsCheckedout)
				o.Refresh(dr);

            // Any exception here is swallowed, for example from a missing StampStatus column or a
            // null factory result. The object is then returned without its status or
            // PostInitialize.
            try
            {
                EObjectStatus estatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                o.InitStatus(estatus, false);
                o.PostInitialize();
            }
            catch (Exception) { }
            return o;
        }

        
        public SsoManualUserRole Add()
		{
		    return Add(System.Guid.NewGuid()) ;
        }
        /// <summary>
        /// Adds a new member to the collection. Optionally specifies its yet not yet used identifier.
        /// </summary>
        /// <returns></returns>
        public SsoManualUserRole Add(Guid id)
        {
            OnAccess();
            SsoManualUserRole r = null ;
			// A read-only collection throws. A null result from the factory makes Add return null
			// and adds nothing.
			if(!IsReadOnly)
			{
                SsoManualUserRole o = this.Root().Factory.CreateSsoManualUserRole(id, this, IsReadOnly);

                if (o != null)
                {
                    // The member is marked New before the parent links are set, and it joins the
                    // collection only after PostInitialize.
                    o.InitStatus(EObjectStatus.New, true);
		            if (m_Parent is SsoManualUser)
		            	o.SsoManualUser= (SsoManualUser)m_Parent;
		            if (m_Parent is SsoRole)
		            	o.SsoRole= (SsoRole)m_Parent;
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
        public class SsoManualUserRolesEnumerator
        {
            IEnumerator baseEnumerator;

            public SsoManualUserRolesEnumerator(IEnumerator baseEnum)
            {

                this.baseEnumerator = baseEnum;

            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoManualUserRole  Current
            {

                get
                {
                    object current = this.baseEnumerator.Current;
                    // The base enumerator must yield DictionaryEntry items; their Value is the
                    // member.
                    return (SsoManualUserRole)((System.Collections.DictionaryEntry)current).Value;
                }
            }



            public void Reset()
            {

                this.baseEnumerator.Reset();
            }

        }
        #endregion
    }
    #endregion //SsoManualUserRoles

}
