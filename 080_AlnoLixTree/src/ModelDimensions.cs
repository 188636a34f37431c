using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;
using AlnoLix.Tree.Interface;

namespace AlnoLix.Tree
{
	/// <summary>
	/// A collection of ModelDimension objects.
	/// </summary>
	public class ModelDimensions : DataCollectionBase
	{
        /// <summary>
        /// Initializes a new instance of the ModelDimensions class.
        /// </summary>
        /// <param name="Parent">The parent of this collection.</param>
        /// <param name="ReadOnly">Whether this should be a read-only collection.</param>
		protected internal ModelDimensions(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Gets the ModelDimension with the specified id.
		/// </summary>
		public ModelDimension this[System.Guid key] 
		{
			get 
			{
				// The timestamp check and access hook run before the lookup, so the dictionary
				// reflects the current state.
				CheckTimeStamp();
				OnAccess();
				object member = m_diction[key];
				// A missing key gives null unless the root is set to throw on missing members.
				if(member == null && this.Root().IndexerThrowsException)
				{	// No such member in the collection -> throw exception
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);					
				}
				return (ModelDimension)member;
			}
		}

		/// <summary>
		/// Gets the <see cref="ModelDimension"/> with the specified Index.
		/// </summary>
		public ModelDimension this[int Index] 
		{
			get 
				{ 
					int index = -1;
					ModelDimension obj = null; 

					// Without an order list, the index follows dictionary enumeration order, which
					// is not stable across changes.
					if (m_orderlist == null) // NOT A SORTED LIST
					{
						ModelDimensionsEnumerator enumerator = this.GetEnumerator();

						while(enumerator.MoveNext())
						{
							index++;
							obj = enumerator.Current;
							if(index == Index)
								return obj;
						}

					} // SORTED LIST 
					else
					{
						// An index past the order list first appends every member not yet listed,
						// in dictionary order; for example, 3 listed and 5 held makes indexes 3
						// and 4 the two unlisted ones.
						if(Index >= m_orderlist.Count)
						{
							DataObjectBase member;
							System.Guid ident;
							foreach (System.Collections.DictionaryEntry entry in m_diction)
							{
								member = (DataObjectBase)entry.Value;
								ident = member.Identification();
								// not already in sortlist --> add
								if(!m_orderlist.ContainsValue(ident))
									m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
						if(Index < m_orderlist.Count)
						{
							System.Guid ident;
							ident = m_orderlist[Index];
							// This goes through the Guid indexer, so a listed id no longer in the
							// collection can throw or return null depending on
							// IndexerThrowsException.
							return this[ident];
						}
					}

				// An index that is still out of range, or negative in the unsorted case, returns
				// null.
				return null;
			}
		}

		/// <summary>
		/// Gets the enumerator.
		/// </summary>
		/// <returns>ModelDimensionsEnumerator</returns>
		public ModelDimensionsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelDimensionsEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Retrieves the objects in this collection that are deleted and returns those.
		/// </summary>
		/// <returns>ModelDimensions</returns>
		public ModelDimensions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The result is a read-only collection with no parent, marked as trash, and shares the
			// root and filter of this collection.
			ModelDimensions trashmatches = new ModelDimensions(null, true);
			trashmatches.m_isTrash = true;
			trashmatches.Root(this.Root());
			trashmatches.m_WhereClause = m_WhereClause;

			foreach (System.Collections.DictionaryEntry entry in m_trashcan)
			{
				ModelDimension obj = (ModelDimension)entry.Value;
				if(obj != null)
				{
					trashmatches.m_diction.Add(obj.Identification(), obj);
				}
			}
			// Only when the local trashcan is empty is the database asked, and whatever it returns
			// is cached back into the trashcan.
			if(trashmatches.Count == 0)
			{
				try 
				{
					trashmatches.Refresh(true);
					foreach (ModelDimension obj in trashmatches)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(Exception Ex)
				{
					
					// A failed load is logged and swallowed, so the caller gets null, the same as
					// "nothing deleted".
					LOG.WriteError(Ex, new string[]{});
				}
			}
            if (trashmatches.Count == 0)
            {
                // An empty trash gives null, not an empty collection.
                return null;
            }
			return trashmatches;
		}

		/// <summary>
		/// Gets the ModelDimension with the specified name.
		/// </summary>
		public ModelDimension this[string memberName] 
		{
			get {	
				CheckTimeStamp();
                OnAccess();
                ModelDimension Member = Name(memberName);
                if (Member == null && this.Root().IndexerThrowsException)
                {	 // No such member in the collection -> throw exception
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);					
                } 				
				return Member;
			}
		}

		/// <summary>
		/// Checks if this collection contains a member with the specified name.
		/// </summary>
		/// <param name="name">Name</param>
		/// <returns>TRUE if this collection contains such a member</returns>
		public bool ContainsName(string name)
		{
			// Matching is case-insensitive through ToUpper, so names differing only in case count
			// as the same.
			return !(Name(name) == null);
		}
		/// <summary>
		/// Gets the ModelDimension with the specified MemberName.
		/// </summary>
		/// <param name="membername">Name</param>
		/// <returns>ModelDimension</returns>
		private ModelDimension Name(string membername)
		{
			if(membername == null)
			{
				return null;
			}
			
			ModelDimension obj = null;

			ModelDimensionsEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if(obj != null)
				{
					if(obj.Name != null)
					{
						// ToUpper uses the current culture, so matches can depend on the thread
						// locale.
						if(obj.Name.ToUpper().Equals(membername.ToUpper()))
						{
							return obj;
						}
					}
				}
			}
			return null;
		}
		#region Abstract
		/// <summary>
		/// Return the object type of the members of this collection as a <see langword="String"/>.
		/// </summary>
		/// <returns>The object type, e.g. Entity or Dimension.</returns>
		public override string ObjectType()
		{
			return "ModelDimension";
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

		/// <summary>
		/// Returns wether Members of this Collection support CheckOut.
		/// </summary>
		/// <returns><c>true</c> if object supports CheckOut/Undo-CheckOut else <c>false</c> is returned.</returns>
		internal override bool CheckoutEnabled()
		{
			return true;
		}	

		internal Model Parent
		{
			get
			{
				return (Model)m_Parent;
			}
		}

		/// <summary>
		/// Creates a member from the specified data row.
		/// </summary>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold a Guid string, otherwise the Guid constructor throws.
			System.Guid ident = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ModelDimension member = this.Root().Factory.CreateModelDimension(ident, this, IsReadOnly);
			if(member != null)
			{
				// A cached member that is already valid or checked out keeps its in-memory data
				// and is not overwritten by the row.
				if(!member.IsValid && !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
			}
			try
			{
				// When there is no StampStatus column, or a null member, the error is swallowed,
				// so status init and PostInitialize are skipped silently.
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch(Exception){}
			return member;
		}

		/// <summary>
		/// Creates a new ModelDimension and adds to collection.
		/// </summary>
		/// <returns>The new ModelDimension</returns>
		public ModelDimension Add(){return Add(System.Guid.NewGuid());}

		/// <summary>
		/// Creates a new ModelDimension and adds to collection.
		/// </summary>
		/// <param name="id">The identification of the new object, if you don't want to use a newly generated one.</param>
		/// <returns>The new ModelDimension</returns>
		public ModelDimension Add(System.Guid id)
		{
			OnAccess();
			ModelDimension member = null;

			if(!IsReadOnly)
			{
				member = this.Root().Factory.CreateModelDimension(id, this, IsReadOnly);
				if(member != null)
				{
					// A new member starts as changed and bound to this collection's model before
					// PostInitialize and insertion.
					member.InitStatus(EObjectStatus.New, true);
					member.IDModel = this.m_Parent.Identification();
					member.PostInitialize();
					AddMemberToCollection(member);
				}
			}
			else
			{
				// A read-only collection rejects Add with an exception instead of returning null.
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return member;
		}

		/// <summary>
		/// A class to enumerate this collection.
		/// </summary>
		public class ModelDimensionsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			/// <summary>
			/// Initializes a new instance of the ModelDimensionsEnumerator class, given its base enumerator.
			/// </summary>
			/// <param name="baseEnum">The base enumerator.</param>
			public ModelDimensionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			/// <summary>
			/// Moves the pointer to the next objects.
			/// </summary>
			/// <returns><see langword="true"/> if the pointer could be moved, otherwise <see langword="false"/>.</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Gets the current object.
			/// </summary>
			/// <value>The object.</value>
			public ModelDimension Current
			{	get 
				{  
					object obj = baseEnumerator.Current;
              
					return (ModelDimension) ((System.Collections.DictionaryEntry) obj).Value; 
				}
			}

			/// <summary>
			/// Resets the pointer to its initial state.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
