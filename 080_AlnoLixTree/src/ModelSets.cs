using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ProceduralLanguage;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of model sets under one model dimension, kept in a dictionary keyed by id with an
	/// optional insertion order list.
	/// </summary>
	public class ModelSets : DataCollectionBase
	{
        protected internal ModelSets(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}


	
		// Returns Object about a hash key
		public ModelSet this[System.Guid key]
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

			        return (ModelSet)o;
			}
		}



		// Returns Object about an index
		public ModelSet this[int Index]
		{
			get
			{
				int position = -1;
				ModelSet member = null;

				// Without an order list the position follows dictionary enumeration order, which
				// is not guaranteed to be stable.
				if(m_orderlist == null)
				{
					ModelSets.ModelSetsEnumerator enumerator = GetEnumerator();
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

		public class ModelSetsEnumerator 
		{
			private IEnumerator baseEnumerator;

			public ModelSetsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelSet Current
			{
				get
				{
	                 object current = baseEnumerator.Current;
					 return (ModelSet)((System.Collections.DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}



		public ModelSets.ModelSetsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelSets.ModelSetsEnumerator(base.GetEnumerator());
		}


		public ModelSets RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is a separate read-only collection with no parent that shares the
			// root and filter of this one.
			ModelSets coll = new ModelSets(null,true);

			coll.m_isTrash = true;

			// needed as factory, do not delete!
			coll.Root(Root()); 
			coll.m_WhereClause = m_WhereClause;

			// if trash has elements:
			ModelSet member;

			// at delivering time:
			// try to gather from trash first! at least to check if they are valid (i.e. not deleted)
			foreach(DictionaryEntry entry in m_trashcan)
			{
				member = (ModelSet) entry.Value;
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
        public ModelSet this[string memberName]
        {
            get
            {
                // check if object is accessible
				CheckTimeStamp();
                OnAccess();

                ModelSet member = Name(memberName);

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

        private ModelSet Name(string membername)
        {
            // Name lookup is a linear scan comparing upper-cased names, so it is case-insensitive
            // and returns the first match.
            if (membername == null) { return null; }
            ModelSet member;

            ModelSets.ModelSetsEnumerator enumerator = this.GetEnumerator();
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
			return "ModelSet";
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

		// Da ModelSets mehrere Parent-Typen kennen muessen (ModelDimension, Estimate)
		internal override bool MultipleParentType()
		{
			return true;
		}


		// function should tell if the class supports the checkout-feature
		// in all inherited classes, where this function returns 'false',
		// the methods Checkout(), Checkin(), IsCheckedOut and also the property
		// 'CheckedOut' are hidden!
		internal override bool CheckoutEnabled () { return true; }


        // Reference to parent top object
        internal ModelDimension Parent
		{
			get
			{
				return  (ModelDimension) m_Parent;
			}
		}

		// create member, used by base
    protected internal override DataObjectBase CreateMember(DataRow dr)
        {

            // create member
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
	            // The factory may return an already cached object; it is refreshed from the row
	            // only if it is not valid and not checked out, so local edits survive.
	            ModelSet member = Root().Factory.CreateModelSet(id,this, IsReadOnly);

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
		public ModelSet Add()
		{
			return Add(System.Guid.NewGuid());
		}



		// add new object with member key
        public ModelSet Add(System.Guid id)
        {
            OnAccess();
            ModelSet newMember = null;

			// A read-only collection throws instead of adding.
			if(!IsReadOnly)
			{
					ModelSet member = Root().Factory.CreateModelSet(id,this, IsReadOnly);
					if(member != null)
					{
						// initialise Status if new object
						member.InitStatus(EObjectStatus.New, true);
						// The new set is bound to the parent dimension before PostInitialize and
						// before it enters the collection.
						member.IDModelDimension = m_Parent.Identification();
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
