#region Using Directives

using System;

using System.Data;
using System.Collections;
using System.Data.SqlClient;
using AlnoLix.Tools.Log;

#endregion

namespace AlnoLix.Tree
{
	/// <summary>
	/// A collection of ModelCubeDimension objects.
	/// </summary>
	public class ModelCubeDimensions
		: DataCollectionBase
	{
		#region Constructors
		/// <summary>
		/// Create a new instance of the ModelCubeDimensions class.
		/// </summary>
		/// <param name="Parent">The data object parent of this modelcubedimensions.</param>
		/// <param name="ReadOnly">True if the modelcubedimensions is read-only.</param>
		/// <returns></returns>
		protected internal ModelCubeDimensions(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		#endregion Constructors

		#region Indexers
		/// <summary>
		/// Index by a key value.
		/// </summary>
		/// <param name="key">The key value.</param>
		/// <returns>The requested ModelCubeDimension.</returns>
		public AlnoLix.Tree.ModelCubeDimension this[Guid key]
		{
			get
			{
				// The timestamp is checked before access so a stale collection is reloaded before
				// the lookup runs.
				CheckTimeStamp();

				OnAccess();

				object result = m_diction[key];
				// A missing key returns null unless the root is configured to throw.
				if( result == null && this.Root().IndexerThrowsException )
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return (AlnoLix.Tree.ModelCubeDimension)result;
			}
		}
		/// <summary>
		/// Index based on integer.
		/// </summary>
		/// <param name="Index">The index.</param>
		/// <returns>The requested ModelCubeDimension.</returns>		
		public AlnoLix.Tree.ModelCubeDimension this[int Index]
		{
			get
			{
				// Without an order list the position is the enumeration position, which costs O(n)
				// per call.
				int i = -1;
				AlnoLix.Tree.ModelCubeDimension fModelCubeDimension = null;

				// no ordering
				if (m_orderlist == null)
				{
					// really brute force here, we need the collection to be ordered first
					foreach(AlnoLix.Tree.ModelCubeDimension aModelCubeDimension in this) 
					{
						i++;
						fModelCubeDimension = aModelCubeDimension;
						if (i == Index)
						{
							return fModelCubeDimension;
						}
					}
				}
				else
				{
					// Members added after ordering are not yet in the order list; they are
					// appended on demand in dictionary order.
					if (Index >= m_orderlist.Count)
					{
						// added members exist
						foreach (DictionaryEntry entry in m_diction)
						{
							AlnoLix.Tree.DataObjectBase o = (AlnoLix.Tree.DataObjectBase)entry.Value;
							Guid key = o.Identification();

							// add to ordered
							if (!m_orderlist.ContainsValue(key))
							{
								m_orderlist.Add(m_orderlist.Count, o.Identification());
							}
						}
					}

					// An index that is still out of range after appending falls through and
					// returns null.
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}

				return null;
			}
		}
		#endregion Indexers

		#region GetEnumerator
		/// <summary>
		/// Implement a type-specific enumerator.
		/// Set the correct read-only flag on each child.
		/// </summary>
		/// <returns>ModelCubeDimensionsEnumerator</returns>
		public ModelCubeDimensionsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			
			OnAccess();
			return new ModelCubeDimensionsEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// (internal class)
		/// </summary>
		public class ModelCubeDimensionsEnumerator
		{
			private IEnumerator baseEnumerator;
			public ModelCubeDimensionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			} 
			/// <summary>
			/// (internal)
			/// </summary>
			/// <returns></returns>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// (internal)
			/// </summary>
			public AlnoLix.Tree.ModelCubeDimension Current 
			{
				get
				{
					object aResult = baseEnumerator.Current;
					return (AlnoLix.Tree.ModelCubeDimension)((System.Collections.DictionaryEntry)aResult).Value;
				}
			}
			/// <summary>
			/// (internal)
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}			
		}
		#endregion GetEnumerator

		#region RummageTrashcan
		/// <summary>
		/// Provides read-only access to the trashcan to fetch already deleted values.
		/// </summary>
		/// <returns>Another instance of ModelCubeDimensions representing the trashcan.</returns>
		public AlnoLix.Tree.ModelCubeDimensions RummageTrashcan()
		{
			CheckTimeStamp();

			OnAccess();

			// The trash view is a detached, read-only collection with no parent, sharing this
			// collection's root and filter.
			AlnoLix.Tree.ModelCubeDimensions trash = 
				new AlnoLix.Tree.ModelCubeDimensions(null, true);
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause = m_WhereClause;
			foreach (object anObject in m_trashcan)
			{
				AlnoLix.Tree.ModelCubeDimension aModelCubeDimension = 
					(AlnoLix.Tree.ModelCubeDimension)((DictionaryEntry)anObject).Value;

				if (aModelCubeDimension != null)
					trash.m_diction.Add(aModelCubeDimension.Identification(), aModelCubeDimension);
			}

			// When no deleted objects are held in memory, the trash is loaded from the database
			// and cached back into m_trashcan.
			if( trash.Count == 0 )
			{
                // Add references to the trashcan
                try
                {
                    // Says we want this collection to refresh also when it is empty,
                    // and that is the major part of this method!
                    trash.Refresh(true);

                    foreach (DataObjectBase anObject in trash)
                    {
                        m_trashcan[anObject.Identification()] = anObject;
                    }
                }
                catch (Exception ex)
                {
                    // Load errors are logged and swallowed; the result then counts as empty and
                    // null is returned.
                    LOG.WriteError(ex);
                }
			}
			// An empty trashcan yields null rather than an empty collection.
			if (trash.Count == 0)
				return null;

			return trash;
		}
		#endregion RummageTrashcan

		#region ObjectType
		/// <summary>
		/// (override)
		/// </summary>
		/// <returns>The object type.</returns>
		public override string ObjectType()
		{
			return "ModelCubeDimension";
		}
		#endregion ObjectType

		#region IdentificationColumn
		/// <summary>
		/// (override)
		/// </summary>
		/// <returns>ID</returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		#endregion IdentificationColumn

		#region IsSsoMember
		/// <summary>
		/// True if the object represented by this collection is an SSO object.
		/// </summary>
		/// <returns>False.</returns>
		internal override bool IsSsoMember()
		{
			return false;
		}
		#endregion IsSsoMember

		#region MultipleParentType
		/// <summary>
		/// True if object type may have more than one parent class.
		/// </summary>
		/// <returns>True.</returns>
		internal override bool MultipleParentType()
		{
			return true;
		}
		#endregion MultipleParentType

		#region CheckoutEnabled
		/// <summary>
		/// (override) Only checked out data objects may be saved.
		/// </summary>
		/// <returns>True.</returns>
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		#endregion CheckoutEnabled

		#region CreateMember
		/// <summary>
		/// Creates and adds a child to this collection given the supplied DataRow.
		/// Implements an abstract method of DataCollectionBase.
		/// </summary>
		/// <param name="dr">DataRow to build member object from.</param>
		/// <returns>The data object.</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold a parsable Guid, otherwise the Guid constructor throws.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());

			AlnoLix.Tree.ModelCubeDimension fModelCubeDimension = this.Root().Factory.CreateModelCubeDimension(id, this, IsReadOnly);
			if (fModelCubeDimension != null)
			{
				// Objects already valid or checked out keep their in-memory state and are not
				// overwritten by the row.
				if (!fModelCubeDimension.IsValid && !fModelCubeDimension.IsCheckedout)
				{
					fModelCubeDimension.Refresh(dr);
				}

				// Optional: the StampStatus may be delivered with the row.
                try
                {
                    // A row without a StampStatus column throws here and is ignored, so InitStatus
                    // and PostInitialize are skipped for such rows.
                    var stampstatus = (ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                    fModelCubeDimension.InitStatus(stampstatus, false);

                    // !! MUST COME AFTER InitStatus !! 
                    fModelCubeDimension.PostInitialize();
                }
                catch (Exception) { }
			}

			return fModelCubeDimension;
		}
		#endregion CreateMember

		#region Add
		/// <summary>
		/// Calls the corresponding overloaded method with a new Guid.
		/// </summary>
		/// <returns>The created child object.</returns>
		public AlnoLix.Tree.ModelCubeDimension Add()
		{
			return Add(Guid.NewGuid());
		}
		/// <summary>
		/// Adds a new object with the supplied identification to the collection.
		/// </summary>
		/// <returns>The created child object.</returns>
		public AlnoLix.Tree.ModelCubeDimension Add(Guid id)
		{
			OnAccess();

			AlnoLix.Tree.ModelCubeDimension fModelCubeDimension = null;

			// Adding to a read-only collection throws instead of returning null.
			if (!IsReadOnly)
			{
				fModelCubeDimension = this.Root().Factory.CreateModelCubeDimension(id, this, IsReadOnly); 
				if (fModelCubeDimension != null)
				{
					// New members start checked out and marked new, so UpdateWithChildCollections
					// saves them.
					fModelCubeDimension.InitStatus(ServerAPI.Database.EObjectStatus.New | ServerAPI.Database.EObjectStatus.New , true);

					// We want to assign parents if set for us to do so
					if (m_Parent is AlnoLix.Tree.ModelCube)
						fModelCubeDimension.ModelCube = (AlnoLix.Tree.ModelCube)m_Parent;

					// We do not want client to make itself responsible for refreshing.
					fModelCubeDimension.PostInitialize();

					// Add mark it as Added
					AddMemberToCollection(fModelCubeDimension);
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());

			return fModelCubeDimension;
		}
		#endregion Add
	}//*** ModelCubeDimensions
}//*** AlnoLix.Tree
