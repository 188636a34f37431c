using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;

namespace AlnoLix.Tree
{
    /// <summary>
    /// @INTERFACE
    /// Main Special collection enhances TreeCollection 
    /// </summary>
    public class ModelReplicationVariables : DataCollectionBase
	{
		#region FINALS

		#endregion

		#region MEMBERS

		#endregion

		#region CREATION
	
		/// <summary>
		/// @INTERFACE
		/// Objects of type ModelReplicationVariables are factoried by this
		/// object. Interface method for internal use.
		/// </summary>
        protected internal ModelReplicationVariables(DataObjectBase Parent, bool ReadOnly) : base(Parent,ReadOnly) 
		{
		}

		#endregion

		#region INTERFACE
		
        /// <summary>
        /// A missing key gives null, or throws when the root's IndexerThrowsException is set.
        /// </summary>
        public ModelReplicationVariable this[Guid key]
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
				return (ModelReplicationVariable)obj;
			}
		}
		
        public ModelReplicationVariable this[int Index]
		{
			get
			{
                int i = -1;
                ModelReplicationVariable obj = null;

                // Without an order list, positions follow the dictionary enumeration order.
                if (m_orderlist == null)
                {
                    ModelReplicationVariablesEnumerator it = GetEnumerator();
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
        public ModelReplicationVariablesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelReplicationVariablesEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		/// @INTERFACE
		/// Returns a copy of the trashcan of the collection.
		/// <br></br>
		/// Returns <c>null</c> if the trashcan is empty.
		/// </summary>
        public ModelReplicationVariables RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
            

            // A read-only collection with no parent that only shows trashed members; it shares the
            // source's where clause so a refresh loads the same trashed set.
            ModelReplicationVariables trashcan = new ModelReplicationVariables(null, true);
			trashcan.m_isTrash = true;
			trashcan.Root(this.Root());

			trashcan.m_WhereClause =	this.m_WhereClause;

            ModelReplicationVariable member;
			
			foreach(DictionaryEntry de in m_trashcan)
			{
                member = (ModelReplicationVariable)de.Value;
				
				if(member != null)
				{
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

        /// <summary>
        /// Looks up by name without regard to case, and follows the same null-or-throw rule as the
        /// key indexer.
        /// </summary>
        public ModelReplicationVariable this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
                ModelReplicationVariable obj = this.Name(memberName);
				if(obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				}

				return obj;
			}
		}

		/// <summary>
		/// Never throws for a missing name, whatever IndexerThrowsException is set to.
		/// </summary>
		public bool ContainsName(string name)
		{
			return Name(name) != null ? true : false;
		}

        public override string ObjectType() { return "ModelReplicationVariable"; }
        internal override string   IdentificationColumn() { return "ID"; }
        internal override bool     IsSsoMember() { return false; }
		internal override bool		MultipleParentType() { return true; }
		internal override bool		CheckoutEnabled(){return true;}

        #endregion
		
		#region IMPLEMENTATION

        /// <summary>
        /// Linear, case-insensitive match on Name; the first match in enumeration order wins, and a
        /// null name gives null.
        /// </summary>
        private ModelReplicationVariable Name(string membername)
		{
			if(membername == null)
				return null;

            ModelReplicationVariable obj = null;

            ModelReplicationVariablesEnumerator it = GetEnumerator();
			while(it.MoveNext())
			{
				obj = it.Current;
				if(obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return obj;
				}
			}
			return null;
		}
		
        /// <summary>
        /// @INTERFACE
        /// Factory methods to create data objects.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold a valid GUID string; otherwise the Guid constructor throws
            // before any object exists.
            Guid memberID = new Guid(dr[this.IdentificationColumn()].ToString());

            ModelReplicationVariable obj = this.Root().Factory.CreateModelReplicationVariable(memberID, this, this.IsReadOnly);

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
        /// Adds a new, empty, modifiable ModelReplicationVariable object with a random unique
        /// identification to the colleciton. The object is already checked
        /// in to the collection.
        /// </summary>
        public ModelReplicationVariable Add()
        {
            return Add(Guid.NewGuid());
        }
        /// <summary>
        /// @INTERFACE
        /// Adds a new, empty, modifiable ModelReplicationVariable object with a given unique
        /// identification to the colleciton. The object is already checked
        /// in to the collection.
        /// </summary>
        public ModelReplicationVariable Add(Guid id)
        {
            OnAccess();
            ModelReplicationVariable adobj = null;
            if (!this.IsReadOnly)
            {
                ModelReplicationVariable obj = this.Root().Factory.CreateModelReplicationVariable(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus(EObjectStatus.New, true);

                    // The new variable always takes the owner's ID as its set ID, so a collection
                    // without a parent throws here.
                    obj.IDReplicationVariableSet = m_Parent.Identification();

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

        internal ModelReplicationVariableSet Parent
        {
            get
            {
                // A direct cast, which throws if the owner is of another type.
                return (ModelReplicationVariableSet)m_Parent;
            }
        }
        #endregion

		#region PROPERTIES

		#endregion
		
		#region ENUMERATOR
		
		#region ModelReplicationVariableEnumerator

		/// <summary>
		/// @INTERFACE
		/// The inner enumarator class is used to step through the 
		/// collection items.
		/// <seealso>
		///ModelReplicationVariables
		/// </seealso>
		/// </summary>
        public class ModelReplicationVariablesEnumerator
		{
			//Instance variables
			IEnumerator baseEnumerator;
			
			public ModelReplicationVariablesEnumerator(IEnumerator baseEnum)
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
			/// Returns the next ModelReplicationVariable object in the collection.
			/// </summary>
            public ModelReplicationVariable Current
			{
				get
				{
					DictionaryEntry obj = (DictionaryEntry)baseEnumerator.Current;
					return (ModelReplicationVariable)obj.Value;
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
		} // class ModelReplicationVariablesEnumerator

		#endregion
		#endregion

		#region EVENTS

		#endregion
		
    }
} // namespace
