using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.XML;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is the enumeratable entity class for the ModelMemberRelation Collection.
	/// </summary>
	/// <remarks>
	/// It is not recommended to use the <see cref="DataCollectionBase"/> constructor. Creation of objects is highly dependent on the connection and make use of a factory method
	/// To create business objects correctly, use <see cref="MasterClass.Factory">MasterClass.Factory</see>
	/// <code>MasterClass.Factory.CreateModelMemberRelations</code>
	/// </remarks>
	public class ModelMemberRelations : DataCollectionBase
	{
		#region " Constructor "

		/// <summary>
		/// Initializes a new instance of the <see cref="ModelMemberRelations"/> class.
		/// </summary>
		/// <param name="Parent">The parent.</param>
		/// <param name="ReadOnly">if set to <c>true</c> [read only].</param>
		protected internal ModelMemberRelations(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			
		}

		#endregion // End Constructor


		#region " Properties "

		/// <summary>Lets you retrieve access a particular element in the collection 
        /// from a given CollectionBase object.</summary> 
        /// <value>The DataObjectBase object in the Collection, 
        /// identified by a given Guid.Empty.</value> 
		public ModelMemberRelation this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object obj;
				obj = this.m_diction[key];
				// A missing key returns null unless the root is set to throw; callers must handle
				// both behaviours.
				if (obj == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ModelMemberRelation) obj;
			}
		}

		/// <summary>Lets you retrieve access a particular element in the collection 
		/// from a given CollectionBase object.</summary>
		/// <value>The DataObjectBase object in the Collection.</value> 
		public ModelMemberRelation this[int Index]
		{
			get
			{
				
				int i;
				ModelMemberRelation obj = null;

				
				// Without an order list the index means position in enumeration order, which is a
				// linear scan; out of range returns null.
				if (this.m_orderlist == null)
				{
					// use the enumarator, it assert the query statement
					ModelMemberRelationsEnumerator enu = this.GetEnumerator();
					i = -1;
					while (enu.MoveNext())
					{
						i++;
						obj = enu.Current;
						if (i == Index)
						{
							return obj;
						}
					}
				}
				else
				{
					
					// Items added since the order list was built are appended in dictionary order,
					// so indexes past the known count still find them.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in this.m_diction)
						{
							DataObjectBase tb;
							tb = (DataObjectBase)entry.Value;
							Guid id = tb.Identification();
							if (!(this.m_orderlist.ContainsValue(id)))
							{
								// The new key is the current count, so keys stay contiguous from 0
								// and match integer indexes.
								this.m_orderlist.Add(this.m_orderlist.Count, tb.Identification());
							}
						}
					}
					
					if (Index < m_orderlist.Count)
					{
						Guid id;
						id = this.m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}


		#endregion // End Properties

		#region " Methods "
		/// <summary>
		/// Returns an enumerator and asserts the query statement
		/// </summary>
		/// <returns>An enumerator for getting the entities</returns>
		public ModelMemberRelationsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelMemberRelationsEnumerator(base.GetEnumerator());
		}
		


		/// <summary>
		/// Rummages the trashcan.
		/// </summary>
		/// <returns></returns>
		public ModelMemberRelations RummageTrashcan()
		{
			
			CheckTimeStamp();
			OnAccess();

			// The trash collection is read-only and has no parent; it shares the root and filter
			// so a server refresh selects the same set.
			ModelMemberRelations coll = new ModelMemberRelations(null, true);
			coll.m_isTrash = true;
			coll.Root(this.Root());
			coll.m_WhereClause = m_WhereClause;

			foreach (DictionaryEntry objCollectionItem in m_trashcan)
			{
				ModelMemberRelation tb = (ModelMemberRelation)objCollectionItem.Value;
				if (tb != null)
				{
					coll.m_diction.Add(tb.Identification(), tb);
				}
			}

			// Only when the in-memory trashcan is empty is the server asked; the fetched items are
			// then cached in m_trashcan for later calls.
			if (coll.Count == 0)
			{
				try
				{
					coll.Refresh(true);
					foreach (DataObjectBase member in coll)
					{
						this.m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception ex)
				{
					// A failed server query is logged and treated as an empty trashcan, so the
					// caller receives null, not an exception.
					LOG.WriteError(ex);
				}
			}

			// An empty trashcan gives null, not an empty collection.
			if (coll.Count == 0)
			{
				return null;
			}
			return coll;
		}

        #endregion // End Methods

        #region " Enumerator class "

            /// <summary>
            /// This class is an entity enumerator for the ModelMemberRelations.<see cref="ModelMemberRelations"/> class.
            /// </summary>
            public class ModelMemberRelationsEnumerator  
            {
				private IEnumerator baseEnumerator;
                /// <summary>
                /// Constructor for the enumerator
                /// </summary>
                /// <param name="baseEnum"> The enumenerator of the base collection.</param>
                public ModelMemberRelationsEnumerator (IEnumerator baseEnum)
                {
					this.baseEnumerator = baseEnum;
                }

                /// <summary>
                /// Moves to the next item in the enumeration
                /// </summary>
                /// <returns>true if the enumerator is advanced to the next element; false if the enumerator is past the end of the collection.</returns>
                public bool MoveNext ()
                {
					return baseEnumerator.MoveNext();
                }
		
                /// <summary>
                /// The current ModelMemberRelation in the enumerator
                /// </summary>
				public ModelMemberRelation Current
                {
                    get 
					{
						object obj = baseEnumerator.Current;
						// The base enumerator yields DictionaryEntry pairs keyed by ID, and only
						// the value is returned.
						return (ModelMemberRelation)((DictionaryEntry)obj).Value;
					}
                }

                /// <summary>
                /// Resets (to first) the enumerator
                /// </summary>
                public void Reset ()
                {
					baseEnumerator.Reset ();
                }
            } //END: Enumerator class

        #endregion

        #region " Abstract Methods Implementation "
        /// <summary>
        /// Constructs a new member.
        /// </summary>
        /// <param name="dr">The dr.</param>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
			Guid id = new Guid (dr[IdentificationColumn()].ToString());
            ModelMemberRelation obj = Root().Factory.CreateModelMemberRelation(id, this, IsReadOnly);
			// Objects reused from the factory that are already valid or checked out are not
			// overwritten, which keeps local edits.
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr); 
			}
			// Rows without a StampStatus column, or with a bad value, leave the object with its
			// default status, and PostInitialize is then skipped.
			try 
			{ 
                EObjectStatus status = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false); 
				obj.PostInitialize();
			} 
			catch (Exception) { } // no report in catch

			return obj;
        }

        /// <summary>
        /// Gets the name of the type of the object.
        /// </summary>
        public override string ObjectType()
        {
            return ModelMemberRelation.OBJECT_TYPE;
        }

        /// <summary>
        /// Returns the name of the unique identification column.
        /// </summary>
        internal override string IdentificationColumn()
        {
			return ModelMemberRelation.MEMBER_ID;
        }
        /// <summary>
        /// Shows if the data of the object are secured with Role Based Security on server.
        /// </summary>
        internal override bool IsSsoMember() 
        {
            return ModelMemberRelation.OBJECTGROUP_SSO;
        }
		/// <summary>
		/// MultipleParentType
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Is the function Checkout enable?
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}

        /// <summary>
        /// Adds a new member.
        /// </summary>
        public ModelMemberRelation Add()
        {
            return Add(Guid.NewGuid()); 
        }

        /// <summary>
        /// Adds a new ModelMemberRelation.
        /// </summary>
        public ModelMemberRelation Add(Guid id)
        {
            OnAccess();
            ModelMemberRelation obj = null;
            if (!IsReadOnly)
            {
                obj = Root().Factory.CreateModelMemberRelation(id, this, IsReadOnly);
                if (obj != null)
                {
					
					// The status is set before the parent link and PostInitialize, so both run on
					// an object already marked for insert.
					obj.InitStatus (EObjectStatus.New, true);
                    
                    // The parent link is set only when the owner is a ModelMember; under any other
                    // parent it stays unset.
                    if (m_Parent is ModelMember)
					{
                        obj.ParentMember = (ModelMember)m_Parent;
                        
					}
                    obj.PostInitialize();
                    this.AddMemberToCollection(obj); // do not call with rows null , this sets status to Insert.
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            } // if (!IsReadOnly)
            return obj;
        }
        #endregion // End Abstract Method Implementation

    }
}
