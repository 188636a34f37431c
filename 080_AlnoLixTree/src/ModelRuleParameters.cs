using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;

namespace AlnoLix.Tree
{
	public class ModelRuleParameters : DataCollectionBase
	{
		#region FINALS

		#endregion

		#region MEMBERS

		#endregion

		#region CREATION
	
		/// <summary>
		/// @INTERFACE
		/// Objects of type ModelRuleParameters are factoried by this
		/// object. Interface method for internal use.
		/// </summary>
		protected internal ModelRuleParameters(DataObjectBase Parent,bool ReadOnly) : base(Parent,ReadOnly) 
		{
		}

		#endregion

		#region INTERFACE
		
        /// <summary>
        /// A missing key gives null, or throws when the root's IndexerThrowsException is set.
        /// </summary>
        public ModelRuleParameter this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj	= m_diction[key];
				if(obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
				return (ModelRuleParameter)obj;
			}
		}

        public ModelRuleParameter this[int Index]
		{
			get
			{
                int i = -1;
                ModelRuleParameter obj = null;

                // Without an order list, positions follow the dictionary enumeration order.
                if (m_orderlist == null)
                {
                    ModelRuleParametersEnumerator it = GetEnumerator();
                    while (it.MoveNext())
                    {
                        i++;
                        obj = it.Current;

                        if (i == Index)
                        {
                            return obj;
                        }
                    }
                }
                else
                {
                    // Members added after the order list was built are appended to its end, so
                    // existing positions stay stable.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dobj = (DataObjectBase)de.Value;
                            Guid id = dobj.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                // The next position is the current count, keeping the list's
                                // positions contiguous from 0.
                                m_orderlist.Add(m_orderlist.Count, dobj.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        Guid id = m_orderlist[Index];
                        // Goes through the key indexer, so a listed ID no longer present gives
                        // null or an exception as that indexer decides.
                        return this[id];
                    }
                }

				// An index past the end, or a negative one, returns null.
				return null;
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Returns an enumerator to browse collection items.
		/// <br></br>
		/// This method will throw <c>NotCheckedOutException</c>
		/// if the collection is already trashed.
		/// </summary>
		/// <exception cref="NotCheckedOutException">
		/// Thrown if the merge setting is set to MergeEnabled and the
		/// collection is not checked out.
		/// </exception>
        public ModelRuleParametersEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelRuleParametersEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		/// @INTERFACE
		/// Returns a copy of the trashcan of the collection.
		/// <br></br>
		/// Returns <c>null</c> if the trashcan is empty.
		/// </summary>
        public ModelRuleParameters RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
            

			// A read-only collection with no parent that only shows trashed members; it shares the
			// source's where clause so a refresh loads the same trashed set.
			ModelRuleParameters trashcan = new ModelRuleParameters(null,true);
			trashcan.m_isTrash = true;
			trashcan.Root(this.Root());

			trashcan.m_WhereClause =	this.m_WhereClause;

            ModelRuleParameter member;
			
			foreach(DictionaryEntry de in m_trashcan)
			{
                member = (ModelRuleParameter)de.Value;
				
				if(member != null)
				{
					// Entries already held in memory are copied first; the database is read only
					// when there are none.
					trashcan.m_diction.Add(member.Identification(),member);
				}
			}
			// are there non-loaded trashdata do request them now:
			if(trashcan.Count == 0)
			{
				try
				{
					// Loaded objects are copied into this trashcan by direct assignment, which
					// also overwrites entries with the same ID, so Add and OnAdd are not used.
					trashcan.Refresh(true);

					foreach(DataObjectBase dob in trashcan)
					{
						//while object is not in a collection DataCollectionBase.Add() would
						//not work correctly.

						// simply add to the trashcan, no OnAdd() must be called

						// set or overwrite! item (can be in the trashcan already reg. 
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch(Exception ex)
				{
					// A failed load is logged and the method goes on to return null, so callers
					// cannot tell a failure from an empty trashcan.
					Log.LOG.WriteError(ex);
				}
			}
			if(trashcan.Count == 0)
				return null;

			return trashcan;
		}

        public override string ObjectType() { return "ModelRuleParameter"; }
        internal override string   IdentificationColumn() { return "ID"; }
        internal override bool     IsSsoMember() { return false; }
		internal override bool		MultipleParentType() { return true; }
		internal override bool		CheckoutEnabled(){return true;}

        #endregion
		
		#region IMPLEMENTATION
        /// <summary>
        /// @INTERFACE
        /// Factory methods to create data objects.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold a valid GUID string; otherwise the Guid constructor throws
            // before any object exists.
            Guid memberID = new Guid(dr[this.IdentificationColumn()].ToString());

            ModelRuleParameter obj = this.Root().Factory.CreateModelRuleParameter(memberID, this, this.IsReadOnly);

            if (obj != null)
            {
                // The factory may return an existing valid or checked-out object; the row is then
                // not applied, so local edits are kept.
                if (!obj.IsValid && !obj.IsCheckedout)
                {
                    obj.Refresh(dr);
                }
                try
                {
                    // A missing or non-numeric StampStatus is ignored: status setup and
                    // PostInitialize are both skipped and the object is still returned.
                    EObjectStatus eStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                    obj.InitStatus(eStatus, false);
                    obj.PostInitialize();

                }
                catch (Exception) { }
            }


            return obj;

        }
        /// <summary>
        /// @INTERFACE
        /// Adds a new, empty, modifiable ModelRuleParameter object with a random unique
        /// identification to the colleciton. The object is already checked
        /// in to the collection.
        /// </summary>
        public ModelRuleParameter Add()
        {
            return Add(Guid.NewGuid());
        }
        /// <summary>
        /// @INTERFACE
        /// Adds a new, empty, modifiable ModelRuleParameter object with a given unique
        /// identification to the colleciton. The object is already checked
        /// in to the collection.
        /// </summary>
        public ModelRuleParameter Add(Guid id)
        {
            OnAccess();
            ModelRuleParameter adobj = null;
            if (!this.IsReadOnly)
            {
                ModelRuleParameter obj = this.Root().Factory.CreateModelRuleParameter(id, this, IsReadOnly);
                if (obj != null)
                {
                    // The status is set before the parent link so the object is new while its
                    // properties are set.
                    obj.InitStatus(EObjectStatus.New, true);

                    // The ModelRule link is set only when the owner is a ModelRule; under any
                    // other owner it stays unset.
                    if (this.m_Parent is ModelRule)
                    {
                        obj.ModelRule = (ModelRule)this.m_Parent;
                    }
                    obj.PostInitialize();
                    this.AddMemberToCollection(obj);
                    adobj = obj;
                }
            }
            else
            {
                // Nothing is created for a read-only collection.
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }

            return adobj;

        }

		#endregion

		#region PROPERTIES

		#endregion
		
		#region ENUMERATOR
		
		#region ModelRuleParameterEnumerator

		/// <summary>
		/// @INTERFACE
		/// The inner enumarator class is used to step through the 
		/// collection items.
		/// <seealso>
		///ModelRuleParameters
		/// </seealso>
		/// </summary>
        public class ModelRuleParametersEnumerator
		{
			//Instance variables
			IEnumerator baseEnumerator;
			
			public ModelRuleParametersEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			/// <summary>
			/// @INTERFACE
			/// Moves to the next object in the collection.
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			

			/// <summary>
			/// Returns the next ModelRuleParameter object in the collection.
			/// </summary>
            public ModelRuleParameter Current
			{
				get
				{
					DictionaryEntry obj = (DictionaryEntry)baseEnumerator.Current;
					return (ModelRuleParameter)obj.Value;
				}
			}
			
			
			/// <summary>
			/// Method to set the enumerator to its initial position, before the first item
			/// of the collection.
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		} // class ModelRuleParametersEnumerator

		#endregion
		#endregion

		#region EVENTS

		#endregion
		
    }
} // namespace
