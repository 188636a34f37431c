using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ProceduralLanguage;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of model set members, kept in a dictionary keyed by id with an optional insertion
	/// order list.
	/// </summary>
	public class ModelSetMembers : DataCollectionBase
	{
        protected internal ModelSetMembers(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}


	
		// Returns Object about a hash key
		public ModelSetMember this[System.Guid key]
		{
			get
			{

				// check if object is accessible
				CheckTimeStamp();
				OnAccess();

			        object o = m_diction[key];

				// A missing key returns null unless the root is set to throw instead.
				if((o == null) && (Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}

			        return (ModelSetMember)o;
			}
		}



		// Returns Object about an index
		public ModelSetMember this[int Index]
		{
			get
			{
				int position = -1;
				ModelSetMember member = null;

				// Without an order list the position follows dictionary enumeration order, which
				// is not guaranteed to be stable.
				if(m_orderlist == null)
				{
					ModelSetMembers.ModelSetMembersEnumerator enumerator = GetEnumerator();
					while(enumerator.MoveNext())
					{
						position++;
						member = enumerator.Current;
						if(position == Index) { return member; }
					}
				}
				else
				{
					// append members which are not yet part of the order list
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase obj = (DataObjectBase) entry.Value;
							System.Guid id = obj.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, id);
							}
						}
					}

					if(Index < m_orderlist.Count)
					{
						System.Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				// An index out of range returns null rather than throwing.
				return null;
			}
		}



///////////////////////////////////
// Enumerator
///////////////////////////////////

		public class ModelSetMembersEnumerator 
		{
			private IEnumerator baseEnumerator;

			public ModelSetMembersEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelSetMember Current
			{
				get
				{
	                 object current = baseEnumerator.Current;
					 return (ModelSetMember)((System.Collections.DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}



		public ModelSetMembers.ModelSetMembersEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelSetMembers.ModelSetMembersEnumerator(base.GetEnumerator());
		}


		public ModelSetMembers RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is a separate read-only collection with no parent that shares the
			// root and filter of this one.
			ModelSetMembers coll = new ModelSetMembers(null,true);

			coll.m_isTrash = true;

			// needed as factory, do not delete!
			coll.Root(Root()); 
			coll.m_WhereClause = m_WhereClause;

			// if trash has elements:
			ModelSetMember member;

			// at delivering time:
			// try to gather from trash first! at least to check if they are valid (i.e. not deleted)
			foreach(DictionaryEntry entry in m_trashcan)
			{
				member = (ModelSetMember) entry.Value;
				if(member != null)
				{
					// Dictionary.Add throws if two trash entries report the same id.
					coll.m_diction.Add(member.Identification(),member);
				}
			} 

			// if nothing is found, try to refresh (don't refresh directly, or otherwise validity won't be clear!)
			if(coll.Count == 0)
			{
				try
				{
					coll.Refresh(true);
					// Store TrashMembers again
					foreach(DataObjectBase entry in coll)
					{
						m_trashcan[entry.Identification()] = entry;
					}
				} 
				catch(System.Exception Ex)
				{
					// A failed reload is logged and treated as an empty trash.
					Log.LOG.WriteError(Ex);
				}
			}

			// An empty trash returns null, not an empty collection.
			if(coll.Count == 0) { return null; }
			return coll;
		}



        // Returns Object about a Name
        public ModelSetMember this[string memberName]
        {
            get
            {
                // check if object is accessible
				CheckTimeStamp();
                OnAccess();

                ModelSetMember member = Name(memberName);

                if ((member == null) && (Root().IndexerThrowsException))
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }

                return member;
            }
        }

        public bool ContainsName(string name)
        {
            return !(this.Name(name) == null);
        }

        private ModelSetMember Name(string membername)
        {
            // Name lookup is a case-insensitive linear scan that returns the first match; null
            // names never match.
            if (membername == null) { return null; }
            ModelSetMember member;

            ModelSetMembers.ModelSetMembersEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                if (member != null &&
                    member.Name != null &&
                    member.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return member;
                }
            }
            return null;
        }


		// Object Name
        public override String ObjectType()
		{
			return "ModelSetMember";
		}

        // Identification column name for TableCollection
        internal override string IdentificationColumn() 
        {                  
            return "ID";
        }

		// property, wo die Mglk von SSO unterstuetzt werden soll
		internal override bool IsSsoMember()
		{
			return false;
		}

		// Da ModelSetMembers mehrere Parent-Typen kennen muessen (ModelSet, Estimate)
		internal override bool MultipleParentType()
		{
			return true;
		}


		// function should tell if the class supports the checkout-feature
		// in all inherited classes, where this function returns 'false',
		// the methods Checkout(), Checkin(), IsCheckedOut and also the property
		// 'CheckedOut' are hidden!
		internal override bool CheckoutEnabled () { return true; }



		// create member, used by base
    protected internal override DataObjectBase CreateMember(DataRow dr)
        {

            // create member
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
	            // The factory may return a cached object; it is refreshed only if it is not valid
	            // and not checked out, so local edits are kept.
	            ModelSetMember member = Root().Factory.CreateModelSetMember(id,this, IsReadOnly);

            // refresh member
            if (member != null && !member.IsValid && !member.IsCheckedout)
            {
                member.Refresh(dr);
            }


            // update status
            try
            {
                // Errors while reading StampStatus are swallowed, leaving the member without
                // status or post-initialisation.
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                // first, init status of members
                member.InitStatus(status, false);
                member.PostInitialize();
            }
            catch (System.Exception) { }
            return member;
        }

		



		// add new object
		public ModelSetMember Add()
		{
			return Add(System.Guid.NewGuid());
		}



		// add new object with member key
        public ModelSetMember Add(System.Guid id)
        {
            OnAccess();
            ModelSetMember newMember = null;

			// A read-only collection throws instead of adding.
			if(!IsReadOnly)
			{
					ModelSetMember member = Root().Factory.CreateModelSetMember(id,this, IsReadOnly);
					if(member != null)
					{
						// initialise Status if new object
						member.InitStatus(EObjectStatus.New, true);
						// The owning set is assigned only when the parent is a ModelSet; under any
						// other parent type the member stays unlinked.
						if(m_Parent is ModelSet) { member.ModelSet = (ModelSet) m_Parent; }
						 member.PostInitialize();

                        // add changed members to Hash-Collection; must be for updates if ids are external given
                        AddMemberToCollection(member);
						newMember = member;					
					}
			}
			else
			{
				throw new AlnoLix.Tree.CollectionIsReadOnlyException(ObjectType());
			}
			return newMember;
		}


	}
}
