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
	/// This is the enumeratable entity class for the ModelDimensionAttributeTableStep Collection.
	/// </summary>
	/// <remarks>
	/// It is not recommended to use the <see cref="DataCollectionBase"/> constructor. Creation of objects is highly dependent on the connection and make use of a factory method
	/// To create business objects correctly, use <see cref="MasterClass.Factory">MasterClass.Factory</see>
	/// <code>MasterClass.Factory.CreateModelDimensionAttributeTableSteps</code>
	/// </remarks>
	public class ModelDimensionAttributeTableSteps : DataCollectionBase
	{

		#region " Constructor "

		/// <summary>
		/// Initializes a new instance of the <see cref="ModelDimensionAttributeTableSteps"/> class.
		/// </summary>
		/// <param name="Parent">The parent.</param>
		/// <param name="ReadOnly">if set to <c>true</c> [read only].</param>
		protected internal ModelDimensionAttributeTableSteps(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			
		}

		#endregion // End Constructor


		#region " Properties "

		/// <summary>Lets you retrieve access a particular element in the collection 
        /// from a given CollectionBase object.</summary> 
        /// <value>The DataObjectBase object in the Collection, 
        /// identified by a given Guid.Empty.</value> 
		public ModelDimensionAttributeTableStep this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object obj;
				obj = this.m_diction[key];
				// A missing key gives null unless the root is set to make indexers throw.
				if (obj == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ModelDimensionAttributeTableStep) obj;
			}
		}

		/// <summary>Lets you retrieve access a particular element in the collection 
		/// from a given CollectionBase object.</summary>
		/// <value>The DataObjectBase object in the Collection.</value> 
		public ModelDimensionAttributeTableStep this[int Index]
		{
			get
			{
				
				int i;
				ModelDimensionAttributeTableStep obj = null;

				
				// Without an order list the index counts through the enumerator, a linear scan; an
				// index out of range returns null.
				if (this.m_orderlist == null)
				{
					// use the enumarator, it assert the query statement
					ModelDimensionAttributeTableStepsEnumerator enu = this.GetEnumerator();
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
					
					// Members missing from the order list are appended in dictionary order before
					// the lookup, so newly added steps still get an index.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in this.m_diction)
						{
							DataObjectBase tb;
							tb = (DataObjectBase)entry.Value;
							Guid id = tb.Identification();
							if (!(this.m_orderlist.ContainsValue(id)))
							{
								// The key is the current count, so order-list keys stay 0..n-1,
								// the same as the integer index.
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
		public ModelDimensionAttributeTableStepsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelDimensionAttributeTableStepsEnumerator(base.GetEnumerator());
		}
		


		/// <summary>
		/// Rummages the trashcan.
		/// </summary>
		/// <returns></returns>
		public ModelDimensionAttributeTableSteps RummageTrashcan()
		{
			
			CheckTimeStamp();
			OnAccess();

			// The trash view is read-only and has no parent; it uses this collection's root and
			// filter so a server refresh finds the deleted steps of the same set.
			ModelDimensionAttributeTableSteps coll = new ModelDimensionAttributeTableSteps(null, true);
			coll.m_isTrash = true;
			coll.Root(this.Root());
			coll.m_WhereClause = m_WhereClause;

			foreach (DictionaryEntry objCollectionItem in m_trashcan)
			{
				ModelDimensionAttributeTableStep tb = (ModelDimensionAttributeTableStep)objCollectionItem.Value;
				if (tb != null)
				{
					coll.m_diction.Add(tb.Identification(), tb);
				}
			}

			// The server is asked only when nothing is cached in memory; the results are stored in
			// m_trashcan for the next call.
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
					// Errors are logged and swallowed, and the empty result then returns null.
					LOG.WriteError(ex);
				}
			}

			if (coll.Count == 0)
			{
				return null;
			}
			return coll;
		}

		#endregion // End Methods

		#region " Enumerator class "

			/// <summary>
			/// This class is an entity enumerator for the ModelDimensionAttributeTableSteps.<see cref="ModelDimensionAttributeTableSteps"/> class.
			/// </summary>
			public class ModelDimensionAttributeTableStepsEnumerator  
			{
				private IEnumerator baseEnumerator;
				/// <summary>
				/// Constructor for the enumerator
				/// </summary>
				/// <param name="baseEnum"> The enumenerator of the base collection.</param>
				public ModelDimensionAttributeTableStepsEnumerator (IEnumerator baseEnum)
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
				/// The current ModelDimensionAttributeTableStep in the enumerator
				/// </summary>
				public ModelDimensionAttributeTableStep Current
				{
					get 
					{
						object obj = baseEnumerator.Current;
						return (ModelDimensionAttributeTableStep)((DictionaryEntry)obj).Value;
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
            ModelDimensionAttributeTableStep obj = Root().Factory.CreateModelDimensionAttributeTableStep(id, this, IsReadOnly);
			// An existing valid or checked-out instance is kept as it is, so its pending edits are
			// not replaced by the row.
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr); 
			}
			// A missing or invalid StampStatus leaves the default status in place and skips
			// PostInitialize without any report.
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
            return ModelDimensionAttributeTableStep.OBJECT_TYPE;
        }

        /// <summary>
        /// Returns the name of the unique identification column.
        /// </summary>
        internal override string IdentificationColumn()
        {
			return ModelDimensionAttributeTableStep.MEMBER_ID;
        }
        /// <summary>
        /// Shows if the data of the object are secured with Role Based Security on server.
        /// </summary>
        internal override bool IsSsoMember() 
        {
            return ModelDimensionAttributeTableStep.OBJECTGROUP_SSO;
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
		/// This cast assumes the owner is a ModelDimensionAttributeTable; the trash view is built
		/// with a null parent, so there this returns null.
		/// </summary>
		internal ModelDimensionAttributeTable Parent
		{
			get
			{
				return (ModelDimensionAttributeTable)this.m_Parent;
			}
		}

        /// <summary>
        /// Adds a new member.
        /// </summary>
        public ModelDimensionAttributeTableStep Add()
        {
            return Add(Guid.NewGuid()); 
        }

        /// <summary>
        /// Adds a new ModelDimensionAttributeTableStep.
        /// </summary>
        public ModelDimensionAttributeTableStep Add(Guid id)
        {
            OnAccess();
            ModelDimensionAttributeTableStep obj = null;
            if (!IsReadOnly)
            {
                obj = Root().Factory.CreateModelDimensionAttributeTableStep(id, this, IsReadOnly);
                if (obj != null)
                {
					
					obj.InitStatus (EObjectStatus.New, true);
                    // The foreign key is taken from the owning object, so Add needs a non-null
                    // parent; on a parentless collection this throws.
                    obj.IDModelDimensionAttributTable = m_Parent.Identification();
                    obj.PostInitialize();
                    // Adding the object with an insert status makes it saved as a new row on the
                    // next update.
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
