using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ProceduralLanguage;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of models under a project, kept in a dictionary keyed by id with an optional
	/// insertion order list.
	/// </summary>
	public class Models : DataCollectionBase
	{
        protected internal Models(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}


	
		// Returns Object about a hash key
		public Model this[System.Guid key]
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

			        return (Model)o;
			}
		}



		// Returns Object about an index
		public Model this[int Index]
		{
			get
			{
				int position = -1;
				Model member = null;

				// Without an order list the position follows dictionary enumeration order, which
				// is not guaranteed to be stable.
				if(m_orderlist == null)
				{
					Models.ModelsEnumerator enumerator = GetEnumerator();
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

		public class ModelsEnumerator 
		{
			private IEnumerator baseEnumerator;

			public ModelsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public Model Current
			{
				get
				{
	                 object current = baseEnumerator.Current;
					 return (Model)((System.Collections.DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}



		public Models.ModelsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new Models.ModelsEnumerator(base.GetEnumerator());
		}


		public Models RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is a separate read-only collection with no parent that shares the
			// root and filter of this one.
			Models coll = new Models(null,true);

			coll.m_isTrash = true;

			// needed as factory, do not delete!
			coll.Root(Root()); 
			coll.m_WhereClause = m_WhereClause;

			// if trash has elements:
			Model member;

			// at delivering time:
			// try to gather from trash first! at least to check if they are valid (i.e. not deleted)
			foreach(DictionaryEntry entry in m_trashcan)
			{
				member = (Model) entry.Value;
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
        public Model this[string memberName]
        {
            get
            {
                // check if object is accessible
				CheckTimeStamp();
                OnAccess();

                Model member = Name(memberName);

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

        private Model Name(string membername)
        {
            // Name lookup is a case-insensitive linear scan that returns the first match; null
            // names never match.
            if (membername == null) { return null; }
            Model member;

            Models.ModelsEnumerator enumerator = this.GetEnumerator();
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
			return "Model";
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

		// Da Models mehrere Parent-Typen kennen muessen (Project, Scenario)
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
        internal Project Parent
		{
			get
			{
				return  (Project) m_Parent;
			}
		}

		// create member, used by base
    protected internal override DataObjectBase CreateMember(DataRow dr)
        {

            // create member
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
	            // The factory may return a cached object; it is refreshed only if it is not valid
	            // and not checked out, so local edits are kept.
	            Model member = Root().Factory.CreateModel(id,this, IsReadOnly);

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
		public Model Add()
		{
			return Add(System.Guid.NewGuid());
		}



		// add new object with member key
        public Model Add(System.Guid id)
        {
            OnAccess();
            Model newMember = null;

			// A read-only collection throws instead of adding.
			if(!IsReadOnly)
			{
					Model member = Root().Factory.CreateModel(id,this, IsReadOnly);
					if(member != null)
					{
						// initialise Status if new object
						member.InitStatus(EObjectStatus.New, true);
						// The new model takes its project id from the parent before
						// PostInitialize; a collection with no parent fails here.
						member.IDProject = m_Parent.Identification();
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
