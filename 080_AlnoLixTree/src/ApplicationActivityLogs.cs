/*
 * Holds the activity-log members of one ApplicationBookingStore as a typed collection over the
 * DataCollectionBase dictionary. Reads go through the Guid indexer, the positional indexer or the
 * typed enumerator. Each read first calls CheckTimeStamp and OnAccess, so the base can bring the
 * members up to date before they are touched. New members come from the root's factory, get linked
 * to the parent store by its identification, and are then registered with AddMemberToCollection.
 * RummageTrashcan returns a separate read-only view of the deleted members and loads them from the
 * database when the in-memory trashcan holds none.
 */
using System;
using AlnoLix.ReplicationAPI.Database;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Kernel;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    public class ApplicationActivityLogs : DataCollectionBase
    {
        protected internal ApplicationActivityLogs(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}
        
        /// <summary>
        /// Returns the member with this identification. When the lookup yields null, it returns
        /// null unless the root has IndexerThrowsException set; in that case it raises
        /// MemberDoesNotExistOrIsNotAccessibleException.
        /// </summary>
        public ApplicationActivityLog  this[System.Guid key] 
        { 
            get 
            {
                CheckTimeStamp();
                this.OnAccess();
                object obj = m_diction[key]; 
                
                if((obj == null) && (this.Root().IndexerThrowsException))
                    throw new AlnoLix.Tree.MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                
                return (ApplicationActivityLog)obj;
            }
        }

        /// <summary>
        /// Resolves a position in one of two ways. Without an order list it walks the enumerator
        /// and returns the Index-th member in dictionary order, and a negative or too large Index
        /// gives null. With an order list it maps the position to an identification and goes
        /// through the Guid indexer, so that indexer's missing-member rule applies here too.
        /// </summary>
        public ApplicationActivityLog  this[int Index]
        {
            get  
            {
                int i = -1; // index
                ApplicationActivityLog obj = null;


                if (m_orderlist == null) {
                    // Enumerieren bis index-tes Element erreicht
                    ApplicationActivityLogsEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext()) 
                    {
                        i++;
                        obj = enumerator.Current;

                        if (i==Index)
                            return obj;
                    }
                } else {
                    // Sync needed?
                    if (Index >= m_orderlist.Count) 
                    {
                        // A position at or past the end of the order list means some dictionary
                        // members were never recorded there, so each unrecorded identification is
                        // appended with the current count as its position. For example, with two
                        // recorded ids and a third member only in the dictionary, Index 2 appends
                        // that third id under key 2 and then resolves it.
                        foreach(DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase tmpObj = (DataObjectBase)entry.Value;
                            System.Guid tmpObjId = tmpObj.Identification();
                            if (!m_orderlist.ContainsValue(tmpObjId))
                                m_orderlist.Add(m_orderlist.Count,tmpObj.Identification());
                        }
                    }
                    
                    // Synced
                    if (Index < m_orderlist.Count) 
                    {
                        // Explore indirect dictionary
                        System.Guid tmpId = m_orderlist[Index];
                        return this[tmpId];
                    }
               }

                // E.O.F.
                return null;
            }
        }

		/// <summary>
		/// method GetEnumerator
		/// </summary>
		public ApplicationActivityLogsEnumerator GetEnumerator()
		{
            // The refresh runs before the enumerator is created, so the walk sees members already
            // updated by the base. The typed wrapper adds no checks of its own.
            CheckTimeStamp();
            this.OnAccess();
			return new ApplicationActivityLogsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// method RummageTrashcan
		/// </summary>
		public ApplicationActivityLogs RummageTrashcan()
		{
            CheckTimeStamp();
            this.OnAccess();

            // The trash view has no parent and is read-only, but it copies this collection's root
            // and where clause so that its own Refresh works with the same root and filter.
            ApplicationActivityLogs coll = new ApplicationActivityLogs(null, true);
			coll.m_isTrash = true;
			coll.Root(this.Root());
			coll.m_WhereClause = this.m_WhereClause;
			
			ApplicationActivityLog temp;
			// Trashcan entries whose value is null are skipped, and the rest are keyed by their
			// identification in the view.
			foreach (DictionaryEntry entry in m_trashcan)
			{
				temp = (ApplicationActivityLog)entry.Value;
				if (temp != null)
				{
					coll.m_diction.Add(temp.Identification(), temp);
				}
			}

            // Still empty?
            if (coll.Count == 0)
            {
                // The database is consulted only when the in-memory trashcan gave nothing. Each
                // member found is written back into this collection's trashcan by identification,
                // so a later call can serve it from memory. A failing refresh is logged and not
                // rethrown.
                try 
                {
                    coll.Refresh(true);
                    foreach(DataObjectBase obj in coll) 
                    {
                        m_trashcan[obj.Identification()] = obj;
                    }
                }
                catch(Exception exc)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(exc);
                }
            }

            // Callers get null, not an empty collection, when no deleted member exists.
            if (coll.Count == 0)
            {
                return null;
            }
            return coll;
		}
		public override string ObjectType()
		{
			return "ApplicationActivityLog";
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
			return false;
		}

		internal ApplicationBookingStore Parent
		{
			get { return (ApplicationBookingStore)this.m_Parent; }
		}
        
        /// <summary>
        /// Builds one member from a data row. The identification column is parsed with the Guid
        /// constructor, which throws for a value that is not a Guid string. The row refresh runs
        /// only for an object that is neither valid nor checked out, so a member the factory
        /// returns already loaded or checked out keeps its current values.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid id = new System.Guid (dr[IdentificationColumn()].ToString());

			// Attach member
			ApplicationActivityLog obj = this.Root().Factory.CreateApplicationActivityLog(id, this, this.IsReadOnly);
			if (obj != null)
			{
				// Refresh from Database? (still needed?)
				if (!obj.IsValid && !obj.IsCheckedout) obj.Refresh(dr);

				// Status verwalten
				try
				{
					// Members loaded here always start in status New, whatever the row holds. Any
					// exception from InitStatus or PostInitialize is swallowed, and the object is
					// still returned.
					EObjectStatus tmpState = EObjectStatus.New;
					obj.InitStatus( tmpState, false);

					// Indicate completed loading
					obj.PostInitialize();
				}
				catch (Exception)
				{
				}
			}

			// Return
			return obj;
		}

        /// <summary>
        /// method Add()
        /// </summary>
        public ApplicationActivityLog Add()
        {
            return this.Add(System.Guid.NewGuid());
        }

        /// <summary>
        /// method Add(System.Guid)
        /// </summary>
        public ApplicationActivityLog Add(System.Guid id)
        {
            // Creates a member under the given identification; the parameterless Add passes a
            // fresh Guid. If the factory returns null, the method returns null and the collection
            // is left unchanged.
            this.OnAccess();
            ApplicationActivityLog obj = null;
            if (!this.IsReadOnly)
            {	
                ApplicationActivityLog objTmp = this.Root().Factory.CreateApplicationActivityLog(id, this, this.IsReadOnly);
                if (objTmp != null)
				{
					objTmp.InitStatus( EObjectStatus.New, true);

                    // The store link is copied from the parent's identification before
                    // PostInitialize, so it is already set when initialization finishes and the
                    // member joins the collection.
                    objTmp.IDApplicationBookingStore = m_Parent.Identification();

					objTmp.PostInitialize();

                    // Als Member dem Enumerator zufuegen
                    this.AddMemberToCollection(objTmp);

                    // return created object
					obj = objTmp;
                }
              } else {
                // Adding to a read-only collection always throws rather than returning null.
                throw new AlnoLix.Tree.CollectionIsReadOnlyException(this.ObjectType());
            }
            return obj;
        }

        /// <summary>
        /// Typed enumerator of the collection
        /// </summary>
        public class ApplicationActivityLogsEnumerator
        {
            /// <summary>
            /// The wrapped enumerator must yield DictionaryEntry items whose values are
            /// ApplicationActivityLog objects; otherwise Current throws InvalidCastException.
            /// </summary>
            private System.Collections.IEnumerator baseEnumerator;

            public ApplicationActivityLogsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ApplicationActivityLog Current
            {
                get
                {
                    return (ApplicationActivityLog)((DictionaryEntry)baseEnumerator.Current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
