using System;
using System.Collections;
using System.Data;
using System.Runtime.InteropServices;

using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    /// <summary>
    /// This collection holds the actions of a tree node, keyed by Guid.
    /// </summary>
    public class VisualFrameworkTreeNodeActions : DataCollectionBase
	{
		#region public members
		#endregion

		#region Construction
		protected internal VisualFrameworkTreeNodeActions(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		#endregion

		#region public indexer methods
		/// <summary>
		/// Provides access to the class with the spefified Guid ID identification.
		/// </summary>
		public VisualFrameworkTreeNodeAction this[Guid key] 
		{
			get
			{
				// The timestamp is checked and access is registered before the dictionary is read.
				CheckTimeStamp();
				OnAccess();
				// Leta först efter i current collection
				object Obj = m_diction[key];
                // A missing key yields null unless the root is set to throw from indexers.
                if (Obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (VisualFrameworkTreeNodeAction)Obj;
			}
		}

		/// <summary>
		/// Provides access to the VisualFrameworkTreeNodeAction with the specified index.
		/// </summary>
		/// <param name="Index">Index for the element.</param>
		/// <returns>VisualFrameworkTreeNodeAction</returns>
		public VisualFrameworkTreeNodeAction this[int Index] 
		{
			get
			{
				int i = -1;
				VisualFrameworkTreeNodeAction Obj = null;
				// Without an order list, the position follows the dictionary enumeration order.
				if(m_orderlist == null) 
				{
					VisualFrameworkTreeNodeActionsEnumerator enumerator = GetEnumerator();
					while(enumerator.MoveNext()) 
					{
						i = i + 1;
						Obj = enumerator.Current;
						if(i == Index)
							return Obj;
					}
				}
				else
				{
					// An index past the order list first appends every member not yet listed, in
					// dictionary order. Each new entry gets the current count as its key.
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
                            Guid id = dob.Identification();
							if(!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						// The lookup goes through the Guid indexer, so it can throw for a missing
						// member.
						return this[key];
					}
				}
				return null;
			}
		}
        #endregion

        #region Explicit interface implementation
        #endregion

        #region Public collection methods
        /// <summary>
        /// Get a enumeration of all element in the collection.
        /// </summary>
        ///<returns>VisualFrameworkTreeNodeActionsEnumerator</returns>
        public VisualFrameworkTreeNodeActionsEnumerator GetEnumerator()
        {
			CheckTimeStamp();
			OnAccess();
            return new VisualFrameworkTreeNodeActionsEnumerator(base.GetEnumerator());
        }
		
		/// <summary>
		/// This method returns a collection that can be inspected for deleted, but not yet comitted,  objects.
		/// </summary>
		/// <returns>A null reference if the trashcan does not contain any objects, otherwise a valid VisualFrameworkTreeNodeActions reference</returns>
		public VisualFrameworkTreeNodeActions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// The trash view is read-only and has no parent. It shares the root and the where
			// clause.
			VisualFrameworkTreeNodeActions collection = new VisualFrameworkTreeNodeActions(null, true);
			collection.m_isTrash = true;
			collection.Root(this.Root());
			collection.m_WhereClause = m_WhereClause;
			
			foreach(DictionaryEntry entry in m_trashcan)
			{
				VisualFrameworkTreeNodeAction Obj = (VisualFrameworkTreeNodeAction)entry.Value;
				if(Obj != null)
                    collection.m_diction.Add(Obj.Identification(), Obj);
			}

			// If nothing is held in memory, deleted rows are read from the database. The results
			// are cached in m_trashcan for later calls. Errors are logged, not thrown.
			if(collection.Count == 0)
			{
				try
				{
					collection.Refresh(true);
					foreach(DataObjectBase dataobject in collection)
                        m_trashcan[dataobject.Identification()] = dataobject;
				}
				catch(Exception e)
				{
					LOG.WriteError(e);
				}
			}
			
			// An empty trash gives null rather than an empty collection.
			if(collection.Count == 0)
				return null;

			return collection;
		}
		#endregion

		#region public collection properties
		/// <summary>
		/// Identifierar typen som används i kollektionen via en sträng
		/// </summary>
		/// <returns>Typnamnet för elementen i kollektionen</returns>
		public override string ObjectType()
		{
			return "VisualFrameworkTreeNodeAction";
		}
		#endregion

		#region Internal collection methods
		/// <summary>
		/// Identification column for the object type.
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// Checks if it is an known SSO member.
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <summary>
		/// Checks if the members can have multiple parent types.
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Checks if it is allowed to check out objects from the collection.
		/// </summary>
		/// <returns></returns>
		internal override bool CheckoutEnabled()
		{
			return true;
		}

        #endregion
        #region Protected collection methods
        #endregion
        #region Data Access
        protected internal override DataObjectBase CreateMember(DataRow dr)
		{
            // The ID column must parse as a Guid, or a FormatException is thrown.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            VisualFrameworkTreeNodeAction element = Root().Factory.CreateVisualFrameworkTreeNodeAction(id, this, IsReadOnly);
            // An object already valid or checked out is not refreshed, so a checked-out object
            // keeps its local edits.
            if (element != null && !element.IsValid && !element.IsCheckedout)
				element.Refresh(dr);

			//Updaterar det interna statusfältet med med hjälp av StampStatus kolumen i tabellen
			try 
			{
                // If StampStatus is missing or not numeric, both InitStatus and PostInitialize are
                // skipped without notice.
                ServerAPI.Database.EObjectStatus status = (ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                element.InitStatus(status, false);
                element.PostInitialize();
			} 
			catch(Exception){}

			return element;
		}
		#endregion
		#region public methods
		/// <summary>
		/// Adds a new VisualFrameworkTreeNodeAction element to the collection.
		/// </summary>
		public VisualFrameworkTreeNodeAction Add()
		{
            // Each call uses a fresh random Guid.
            return Add(Guid.NewGuid());
		}
		
        /// <summary>
		/// Adds a new VisualFrameworkTreeNodeAction element to the collection.
        /// </summary>
        /// <returns>VisualFrameworkTreeNodeAction</returns>
		public VisualFrameworkTreeNodeAction Add(Guid id)
		{
			OnAccess();
			VisualFrameworkTreeNodeAction obj = null;
            if (IsReadOnly == false)
            {
				// Create a new base object for the member.
                
                VisualFrameworkTreeNodeAction element = Root().Factory.CreateVisualFrameworkTreeNodeAction(id, this, IsReadOnly);
                if (element != null)
                {
                    // The element starts with status New, so a later update inserts it.
                    element.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
                    // The back-link is set only when the parent is a tree node.
                    if (m_Parent is Tree.VisualFrameworkTreeNode)
                    	element.VisualFrameworkTreeNode = (Tree.VisualFrameworkTreeNode)m_Parent;

                    // PostInitialize runs before the element becomes visible in the collection.
                    element.PostInitialize();
                    AddMemberToCollection(element);

                    obj = element;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return obj;
		}
		#endregion
		
		#region Enumerator
		/// <summary>
		/// Enumerátor för kollektionen VisualFrameworkTreeNodeActions
		/// </summary>
		public class VisualFrameworkTreeNodeActionsEnumerator 
		{
			IEnumerator baseEnumerator;
            /// <summary>
			/// Constructor
            /// </summary>
            /// <param name="baseEnum"></param>
			public VisualFrameworkTreeNodeActionsEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}
            /// <summary>
			/// Moves to the next element in the collection
            /// </summary>
			/// <returns></returns>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Gets the current element in the collection.
			/// </summary>
			///<returns>VisualFrameworkTreeNodeAction</returns>
			public VisualFrameworkTreeNodeAction Current 
			{  
				get 
				{
					object obj = baseEnumerator.Current;
					DictionaryEntry de = (DictionaryEntry)obj;
					return (VisualFrameworkTreeNodeAction)de.Value;
				}
			}
			/// <summary>
			/// Sets the enumerator to its next position, which is the first element in the collection.
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
