using System; 
using System.Data;
using System.Collections; 
using System.ComponentModel; 
using AlnoLix.Tools; 
using AlnoLix.Resource; 
using EmptyArgumentException = AlnoLix.Tools.DWCoreEmptyArgumentException; 	

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object represents a collection of selected ApplicationBookingStoreUserPermission objects.
	/// </summary>
	public class ApplicationBookingStoreUserPermissions : DataCollectionBase
	{
		#region Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		protected internal ApplicationBookingStoreUserPermissions(DataObjectBase Parent, System.Boolean ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion 
		#region Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This property returns the ApplicationBookingStoreUserPermission object with the specified GUID.
		/// </summary>
		/// <param name="key">A Guid object representing the primary key 
		/// in the object source</param>
		public ApplicationBookingStoreUserPermission this [System.Guid key] 
		{
			get 
			{
				// The timestamp is checked and access is handled before the key lookup.
				CheckTimeStamp();
				OnAccess();
				object result = m_diction[key];
				// A missing key either throws or returns null, depending on
				// Root().IndexerThrowsException.
				if(result == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				else
				{
					return (ApplicationBookingStoreUserPermission)result;
				}
			}
		}
		/// <summary>
		/// This property the ApplicationBookingStoreUserPermission object on the specified index value.
		/// </summary>
		/// <remarks>This property is slower than the indexing by Guid.</remarks>
		/// <param name="Index">A zero based index value.</param>
		public ApplicationBookingStoreUserPermission this[int Index]
		{
			get
			{
				// pos starts at -1, so Index 0 is the first enumerated member.
				int pos                 = -1;
				ApplicationBookingStoreUserPermission returnObject = null;
				if (m_orderlist == null)
				{
					ApplicationBookingStoreUserPermissions.ApplicationBookingStoreUserPermissionsEnumerator enumerator = GetEnumerator();
					while (enumerator.MoveNext())
					{
						pos++;
						returnObject = enumerator.Current;
						if (pos == Index)
						{
							return returnObject;
						}
					}
				}
				else
				{
					// Members not yet in the order list are appended at the end with dense keys,
					// so an index beyond the known order can still resolve.
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid memberId = member.Identification();
							if(!m_orderlist.ContainsValue(memberId))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());	
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				// Null is returned for an index that is out of range or negative.
				return null;
			}
		}
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// End Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#endregion
		#region Public Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#region GetEnumerator
		/// <summary>
		/// This method returns an enumerator that can iterate through
		/// the inner list.
		/// </summary>
		public ApplicationBookingStoreUserPermissions.ApplicationBookingStoreUserPermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ApplicationBookingStoreUserPermissions.ApplicationBookingStoreUserPermissionsEnumerator(base.GetEnumerator());
		}
		#endregion
		#region RemoveFromTrashcan
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Methods returning another collection of new objects based on
		// Trashcan method.
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This method returns new collection from deleted objects
		/// that are still in memory.
		/// </summary>
		public ApplicationBookingStoreUserPermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is read-only and has no parent. It shares the root and the where
			// clause so that its Refresh targets the same set.
			ApplicationBookingStoreUserPermissions returnList = new ApplicationBookingStoreUserPermissions(null, true);
			returnList.m_isTrash = true;
			returnList.Root(this.Root());
			returnList.m_WhereClause = this.m_WhereClause;
			foreach(DictionaryEntry entry  in this.m_trashcan)
			{
				ApplicationBookingStoreUserPermission projectOrModelUserPermission = (ApplicationBookingStoreUserPermission)entry.Value;
				if(projectOrModelUserPermission != null)
				{
					returnList.m_diction.Add(projectOrModelUserPermission.Identification(), projectOrModelUserPermission);
				}
			}
			// With nothing held in memory, the trash is loaded from the store and each member is
			// cached back into this trashcan.
			if(returnList.Count == 0)
			{
				try
				{
					returnList.Refresh(true);
					foreach (ApplicationBookingStoreUserPermission projectOrModelUserPermission in returnList)
					{
						this.m_trashcan[projectOrModelUserPermission.Identification()] = projectOrModelUserPermission;
					}
				}
				catch(Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			if(returnList.Count == 0)
			{
				return null;
			}
			else
			{
				return returnList;
			}
		}
		#endregion

		#endregion
		#region Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#region Class Name
		/// <summary>
		/// This method returns ProjectOrModelUserPermission, name of the contained object
		/// </summary>
		public override string ObjectType()
		{
			// The type name returned here differs from the class name. Lookup errors and
			// exceptions carry this string.
			return "ProjectOrModelUserPermission";
		}
		#endregion
		#region IdentificationColumn
		/// <summary>
		/// This method returns "ID", name of the primary key member
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		#endregion
		#region IsSsoMember
		/// <summary>
		/// Returns false. The ApplicationBookingStoreUserPermissions collection is stored locally.
		/// </summary>
		internal override System.Boolean IsSsoMember()
		{
			return false;
		}
		#endregion
		#region MultiParentType
		/// <summary>
		/// Returns true. The ApplicationBookingStoreUserPermissions collection can have multiple parents.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}
		#endregion
		#region CheckoutEnable
		/// <summary>
		/// Returns true. The ApplicationBookingStoreUserPermissions collection support checkout.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		#endregion
		#region CreateMember
		/// <summary>
		/// This method returns a new member created from the specified DataRow.
		/// </summary>
		/// <param name="dr">A valid DataRow containing all data 
		/// member values.</param>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// Create empty object
			System.Guid id =  new Guid(dr[this.IdentificationColumn()].ToString());
			ApplicationBookingStoreUserPermission obj = Root().Factory.CreateApplicationBookingStoreUserPermission(id, this, this.IsReadOnly);
			// Members that are already valid or checked out are not overwritten from the row, so
			// local state is preserved.
			if(obj!=null && !obj.IsValid && !obj.IsCheckedout)
			{
				// Update object
				obj.Refresh(dr);
			}
			// StampStatus is optional. Any failure while reading it skips status setup and
			// PostInitialize without any error.
			try
			{
                AlnoLix.ServerAPI.Database.EObjectStatus stampStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(stampStatus, false);
				obj.PostInitialize();
			}
			catch(Exception){}
			
			return obj;
		}
		#endregion
		#endregion
		#region Add
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Add methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This method adds a new ApplicationBookingStoreUserPermission member to the collection.
		/// The new member is inited with a new GUID.
		/// </summary>
		public ApplicationBookingStoreUserPermission Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// This method adds a new ApplicationBookingStoreUserPermission member to the collection 
		/// and initializes it with the specified GUID object.
		/// </summary>
		/// <param name="id">A valid GUID. A valid GUID not already in the database. Must
		/// not be an empty GUID..</param>
		public ApplicationBookingStoreUserPermission Add(System.Guid id)
		{
			OnAccess();
			ApplicationBookingStoreUserPermission returnObject = null;
			// A read-only collection throws. A null from the factory makes the method return null.
			if (! this.IsReadOnly)
			{
				ApplicationBookingStoreUserPermission obj = Root().Factory.CreateApplicationBookingStoreUserPermission(id, this, this.IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The new member is linked to its parent only when this collection belongs to
					// an ApplicationBookingStore.
					if(this.m_Parent is ApplicationBookingStore)
					{
						obj.ApplicationBookingStore = (ApplicationBookingStore)this.m_Parent;
					}
					obj.PostInitialize();
					this.AddMemberToCollection(obj);
					returnObject = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return returnObject;
		}
		#endregion

		#region Public Class ApplicationBookingStoreUserPermissionsEnumerator
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Custom Enumerator
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
        /// <summary>
		/// When called by the GetEnumerator method in the ApplicationBookingStoreUserPermissions class, this class
		/// provide an enumerator capable of iterating through a collection of ApplicationBookingStoreUserPermission objects.
		/// </summary>
		public class ApplicationBookingStoreUserPermissionsEnumerator 
		{
			private System.Collections.IEnumerator baseEnumerator;
			
			/// <summary>
			/// Constructor of an enumerator object.
			/// </summary>
			/// <param name="baseEnum">A valid inner GetEnumerator.</param>
			public ApplicationBookingStoreUserPermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Tries to positions the enumerator to the next member in the collection.
			/// Returns false if at end of collection.
			/// </summary>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

				/// <summary>
				/// Returns the current ApplicationBookingStoreUserPermission in the collection.
				/// </summary>
				public ApplicationBookingStoreUserPermission Current 
				{
					get 
					{
						object current = baseEnumerator.Current;
						// The stored value is unwrapped from the DictionaryEntry that the base
						// enumerator yields.
						return (ApplicationBookingStoreUserPermission)((DictionaryEntry)current).Value;
					}
				}

			/// <summary>
			/// Reset position in collection to before the first member.
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		
		}
		#endregion			
	}
}
