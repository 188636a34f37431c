using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    /// <summary>
    ///     Auto-generated collection class (Base class) for VisualFrameworkAction objects. <br/>
    ///     <br/>
    ///     Represents a collection of <see cref="AlnoLix.Tree.VisualFrameworkAction"/> with methods for manipulating and triggering actions on the collection and its members. <br/>
    ///     <br/>
    ///     <seealso cref="AlnoLix.Tree.VisualFrameworkAction"/>
    /// </summary>

    public class VisualFrameworkActions : DataCollectionBase
    {
        #region Internal constructors and methods
        /// <summary>
        ///     Constructor for use by the Root class only - do NOT use it in your code.
        /// </summary>
        protected internal VisualFrameworkActions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        { }
        #endregion Internal constructors and methods

        #region Public methods and properties


		/// <summary>
        ///     Indexer using <see cref="AlnoLix.Tree.VisualFrameworkAction"/> identification.
        /// </summary>
        /// <returns> A <see cref="AlnoLix.Tree.VisualFrameworkAction"/> object.</returns>
		public VisualFrameworkAction this[System.Guid key]
		{ 
			get
			{
				// The timestamp is checked and access is signalled before the lookup, so the
				// dictionary read sees current contents.
				CheckTimeStamp();
				OnAccess();
				object item=m_diction[key];
				// A missing key gives null unless the root is set to make indexers throw; callers
				// must handle both outcomes.
				if (item==null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
				return((VisualFrameworkAction)item);
			}
		}

        /// <summary>
        ///     Indexer using the natural indexing order of the collection.
        /// </summary>
		public VisualFrameworkAction this[int Index]
		{ 
			get
			{
				// Positions start at -1 so that the first item counted becomes index 0.
				int i=-1;
                VisualFrameworkAction obj = null;
				// Without an order list, position follows enumeration order of the underlying
				// dictionary, and each call walks the collection from the start.
				if (m_orderlist==null)
				{
                    VisualFrameworkActionsEnumerator enumer = GetEnumerator();
					while(enumer.MoveNext())
					{
						i=i+1;
                        obj = enumer.Current;
							if (i==Index)
							{
								return(obj);
							}
					}				
				}
				else
				{
					// An index past the recorded order appends every member not yet listed, giving
					// each the next free position; existing positions never move.
					if (Index>=m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry pair in m_diction)
						{
							DataObjectBase dob=(DataObjectBase) pair.Value;
							System.Guid    id=dob.Identification();
							if (!(m_orderlist.ContainsValue(id)))
							{
								// The key is the current count, so positions stay dense: with
								// three entries the next member gets position 3.
								m_orderlist.Add(m_orderlist.Count,dob.Identification());
							}
						}
					}
					// Still out of range after the append, the index falls through and null is
					// returned rather than an exception.
					if (Index<m_orderlist.Count)
					{
						System.Guid id=m_orderlist[Index];
						// Resolving through the Guid indexer means a listed id that is no longer
						// in the dictionary can throw when the root makes indexers throw.
						return(this[id]);
					}
				}
				// Negative indexes and indexes past the end both end up here.
				return(null);
			}
		}

        /// <summary>
        ///     Returns an enumerator object for iterating over the collection.
        /// </summary>
        public VisualFrameworkActions.VisualFrameworkActionsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new VisualFrameworkActions.VisualFrameworkActionsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        ///     Browsing the collection of deleted <see cref="AlnoLix.Tree.VisualFrameworkAction"/>. <br/>
        ///     <br/>
        ///     This method returns a new <see cref="AlnoLix.Tree.VisualFrameworkActions"/> with all the deleted 
        ///     <see cref="AlnoLix.Tree.VisualFrameworkAction"/> - you may then call the Refresh(true) method on the 
        ///     <see cref="AlnoLix.Tree.VisualFrameworkActions"/> and commit the delete 
        ///     - that action can't be undone with only an UndeleteAll().
        /// </summary>
        public VisualFrameworkActions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();        
            // The trash view is a separate read-only collection with no parent, bound to this root
            // and filter so a later refresh loads the same set.
            VisualFrameworkActions members=new VisualFrameworkActions(null,true);
            // Marking it as trash before any refresh makes its loads select deleted rows.
            members.m_isTrash=true;
            members.Root(Root());
            members.m_WhereClause=m_WhereClause;
            foreach(DictionaryEntry de in m_trashcan)
            {   
                VisualFrameworkAction obj=(VisualFrameworkAction)de.Value;
                if (obj!=null)
                {
                    members.m_diction.Add(obj.Identification(),obj);
                }
            }
            // Only when nothing is held in memory is the database asked, and the loaded items are
            // kept in this trashcan so the next call finds them.
            if (members.Count==0)
            {
                try
                {
                    members.Refresh(true);
                    foreach(DataObjectBase obj in members)
                    {
                        m_trashcan[obj.Identification()]=obj;
                    }
                }
                catch (Exception e)
                { 
                    // A failed load is logged and treated as an empty trashcan.
                    LOG.WriteError(e);
                } 
            }
            // An empty trashcan gives null, not an empty collection.
            if (members.Count==0)
            {
                return(null);
            }
            return(members);
        }


		/// <summary>
        ///     Indexer using name as identificator. Default is "".
        /// </summary>
        /// <returns> A <see cref="AlnoLix.Tree.VisualFrameworkAction"/> object.</returns>
		public VisualFrameworkAction this[string memberName]
		{ 
            get
            {
                CheckTimeStamp();
                OnAccess();
                // The name match ignores case, so "Save" and "SAVE" find the same member.
                VisualFrameworkAction obj = Name(memberName);
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return obj;
            }
		}
        
        /// <summary>
        ///     Tests if a member with given name already exist in the collection.
        /// </summary>
        public bool ContainsName(string name)
        {
            return (Name(name) != null);
        }

        #endregion Public methods and properties

        #region Private methods and properties

		private VisualFrameworkAction Name(string membername)
		{
			// A null name never matches; an empty string matches only members whose name is empty.
			if (membername==null)
				return null;
            VisualFrameworkAction obj=null;
            VisualFrameworkActionsEnumerator enumer = GetEnumerator();

            while (enumer.MoveNext())
            {
                obj = enumer.Current;
                // Members with a null name are skipped. The first match in enumeration order wins
                // when names repeat.
                if (obj != null && obj.Name != null &&
                    membername.ToUpper().Equals(obj.Name.ToUpper()))
                {
                    return (obj);
                }
            }
            return null;
		}
        #endregion Private methods and properties

        #region Protected and internal methods

        /// <summary>
        ///     Returns string constant typename of the collection class.
        /// </summary>
        public override string ObjectType()
        {
            return ("VisualFrameworkAction");
        }

        internal override string IdentificationColumn() 
        {
            return ("ID");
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

        internal VisualFrameworkSubSystem Parent
        {
            get
            {
                return (VisualFrameworkSubSystem)m_Parent;
            }
        }

        /// <summary>
        /// Creates a VisualFrameworkAction object from a DataRow.
        /// </summary>
        /// <param name="dr">DataRow containing the item data.</param>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The id column is read as text and parsed; a row with a missing or malformed id
            // throws here.
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
            VisualFrameworkAction obj = Root().Factory.CreateVisualFrameworkAction(id, this, IsReadOnly);
            // Row data overwrites only an object that is not yet valid and not checked out, so
            // local edits held by a cached or checked-out instance survive a reload.
            if (obj != null && (!obj.IsValid && !obj.IsCheckedout))
            {
                obj.Refresh(dr);
            }
            // A row without a usable StampStatus column is skipped silently, leaving the status
            // and post-initialisation as they were.
            try
            {
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(status, false);
                obj.PostInitialize();
            }
            catch (Exception)
            { 
            }
            return obj;
        }
        #endregion Protected and internal methods
	
		#region Public methods

        /// <summary>
        ///     Creates a new <see cref="AlnoLix.Tree.VisualFrameworkActions"/> with a dynamically generated id.
        /// </summary>
        /// <returns>A new <see cref="AlnoLix.Tree.VisualFrameworkAction"/> object.</returns>
        public VisualFrameworkAction Add()
        {
            return Add(System.Guid.NewGuid());
        }

        /// <summary>
        ///     Creates a new <see cref="AlnoLix.Tree.VisualFrameworkActions"/> with a specific id given as parameter.
        /// </summary>
        /// <returns>A new <see cref="AlnoLix.Tree.VisualFrameworkAction"/> object.</returns>
		public VisualFrameworkAction Add(System.Guid id)
		{
            OnAccess();
            VisualFrameworkAction obj=null;
            // Only writable collections can create members; read-only ones always throw.
            if (!IsReadOnly)
            {
                obj = Root().Factory.CreateVisualFrameworkAction(id, this, IsReadOnly);
                if (obj != null)
                {
                    // The new object is marked as new before it is linked to the parent subsystem
                    // and added, so it is inserted on the next update.
                    obj.InitStatus(EObjectStatus.New, true);
                    // The owning subsystem id is taken from the parent collection, which must not
                    // be null here.
                    obj.IDVisualFrameworkSubSystem = m_Parent.Identification();
                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return obj;
        }
        #endregion Public methods

		#region Public enumerator

        /// <summary>
        ///     Enumerator class for enumerating <see cref="AlnoLix.Tree.VisualFrameworkAction"/> object. <br/>
        ///     <br/>
        ///     <seealso cref="AlnoLix.Tree.VisualFrameworkAction"/>
        /// </summary>
		public class VisualFrameworkActionsEnumerator
		{
            private IEnumerator baseEnumerator;

            public VisualFrameworkActionsEnumerator(IEnumerator baseEnum)
			{
                baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (baseEnumerator.MoveNext());
			} 

            public VisualFrameworkAction Current
			{
				get
				{
                    object current = baseEnumerator.Current;
					// Each entry of the base enumerator is a dictionary pair; the item is its
					// value.
					return((VisualFrameworkAction)((DictionaryEntry)current).Value);
				}
			}

			public void Reset()
			{
                baseEnumerator.Reset();
			} 
		} 

		#endregion Public enumerator
	

	}
}
