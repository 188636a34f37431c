/*
 * Holds the ApplicationBookingData members of one ApplicationBookingStore parent in a Guid-keyed
 * dictionary inherited from DataCollectionBase, with an optional position list for index access.
 * Members come in two ways. CreateMember builds one from a loaded data row through the root's
 * factory. Add builds a new one marked New and stamped with the parent's identification. Lookups
 * by Guid and by position, and the typed enumerator, run CheckTimeStamp and OnAccess first, either
 * directly or through GetEnumerator. RummageTrashcan builds a separate read-only collection from
 * the trashcan entries and loads them when none are cached.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// ApplicationBookingDatas contains ApplicationBookingData objects
	/// </summary>
	public class ApplicationBookingDatas : DataCollectionBase
	{
		#region Constructor
		/// <summary>
		/// constructor
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal ApplicationBookingDatas(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{

		}
		#endregion		

		#region IEnumerable like properties/methods
		/// <summary>
		/// iterates over all ApplicationBookingData objects
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		public ApplicationBookingData this[System.Guid key]
		{
			get
			{
				this.CheckTimeStamp();
				OnAccess();
				// A key that is not in the dictionary yields null here. The root's
				// IndexerThrowsException setting then decides whether the caller gets an exception
				// or that null.
				object objDE = m_diction[key];
				if (objDE == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ApplicationBookingData) objDE;
			}
		}
		/// <summary>
		/// iterates over all ApplicationBookingData objects
		/// </summary>
		/// <param name="Index"></param>
		/// <returns></returns>
		public ApplicationBookingData this[int Index]
		{
			get
			{
				// Without a position list, the index is a count along the enumerator, so positions
				// follow dictionary enumeration order. An Index below zero, or at or past the end,
				// never matches and falls through to null.
				int i = -1;
				ApplicationBookingData child = null;

				if (this.m_orderlist == null)
				{
					ApplicationBookingDatasEnumerator enumerator = this.GetEnumerator();
					while (enumerator.MoveNext())
					{
						i++;
						child = enumerator.Current;
						if (i == Index)
						{
							return child;
						}
					}
				}
				else
				{
					// Fehlende Objekte aus dem Dictionary in den OrderList eintragen, falls Listengröße 
					// dem Index entspricht.
					if (Index >= m_orderlist.Count)
					{
						// Appends each dictionary member not yet listed under the next free
						// position, so positions stay contiguous. Example: the list holds
						// positions 0 and 1, the dictionary has four members and Index is 3. The
						// two unlisted members get positions 2 and 3, and the lookup below
						// resolves position 3.
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase member = (DataObjectBase) de.Value;
							System.Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, member.Identification());
						}
					}
				
					if (Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						// Resolves through the Guid indexer, so the time-stamp check runs again. A
						// listed id that is no longer in the dictionary can raise
						// MemberDoesNotExistOrIsNotAccessibleException there.
						return this[id];
					}
				}
				// Reached when no member sits at Index, including an Index still past the end
				// after the list was filled.
				return null;
			}
		}

		/// <summary>
		/// GetEnumerator
		/// </summary>
		/// <returns></returns>
		public ApplicationBookingDatasEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			OnAccess();
			// The base enumerator yields DictionaryEntry items, which the nested enumerator
			// unwraps to their values.
			return new ApplicationBookingDatasEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		/// ApplicationBookingDatasEnumerator
		/// </summary>
		public class ApplicationBookingDatasEnumerator
		{
			#region Private Members
			private IEnumerator baseEnumerator;
		
			public ApplicationBookingDatasEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			#endregion

			#region IEnumerator like properties/methods
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			/// <summary>
			/// returns the next ApplicationBookingData
			/// </summary>
			public ApplicationBookingData Current
			{
				get
				{
					object objDE = baseEnumerator.Current;
					// Casts the current entry's value, so it is valid only after MoveNext has
					// returned true.
					return (ApplicationBookingData) ((System.Collections.DictionaryEntry)objDE).Value;
				}
			}
		
			/// <summary>
			/// resets the internal base enumerator
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
			#endregion
		}
		#endregion

		#region SearchTrashcan
		/// <summary>
		/// RummageTrashcan of ApplicationBookingData
		/// </summary>
		/// <returns></returns>
		public ApplicationBookingDatas RummageTrashcan()
		{
			this.CheckTimeStamp();
			OnAccess();

			// The trash collection is created read-only with no parent, so its Parent property
			// gives null. It takes this collection's root and where clause for its later Refresh.
			ApplicationBookingDatas trash = new ApplicationBookingDatas(null, true);
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause = this.m_WhereClause;
			// Copies the cached trashcan entries into the trash dictionary under each object's
			// identification, skipping null values.
			foreach (object entry in m_trashcan)
			{
				ApplicationBookingData obj = (ApplicationBookingData) ((System.Collections.DictionaryEntry)entry).Value ;
				if (obj!=null)
				{
					trash.m_diction.Add(obj.Identification(), obj);
				}
			}
			// Loads only when nothing was cached. Refresh(true) fills the trash collection, then
			// each loaded object is stored in this collection's trashcan under its identification,
			// overwriting any entry with that key, so the next call can use the cache.
			if (trash.Count == 0)
			{
				try
				{
					trash.Refresh(true);
					foreach (DataObjectBase obj in trash)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(Exception ex)
				{
					// Load failures are logged and swallowed, leaving trash empty so that the
					// method returns null.
					LOG.WriteError(ex);
				}
			}
			// Callers get null, never an empty collection, when nothing is found.
			if (trash.Count == 0)
			{
				return null;
			}
			return trash;
		}
		#endregion

		#region overrides
		/// <summary>
		/// returns the type of the objects in this collection
		/// </summary>
		/// <returns></returns>
		public override string ObjectType()
		{
			// This type name is what MemberDoesNotExistOrIsNotAccessibleException and
			// CollectionIsReadOnlyException receive from this class.
			return "ApplicationBookingData";
		}
		internal override string IdentificationColumn()
		{
			// CreateMember reads each member's Guid from this column.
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
			return true;
		}
		internal ApplicationBookingStore Parent
		{
			get
			{
				// A parent of another type throws InvalidCastException, and the trash collection's
				// null parent gives null.
				return (ApplicationBookingStore) m_Parent;
			}
		}
		#endregion
		
    
		#region CreateMember
		/// <summary>
		/// creates an ApplicationBookingData from the current datarow
		/// </summary>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The Guid constructor throws if the column text is not a valid Guid, and this line is
			// outside the try below.
			System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString()) ;
			
			ApplicationBookingData member = this.Root().Factory.CreateApplicationBookingData(id, this, this.IsReadOnly);
			
			// A member the factory returns already valid, or one that is checked out, keeps its
			// current values and is not overwritten from the row.
			if(member!=null && !member.IsValid && !member.IsCheckedout)
			{
				member.Refresh(dr);
			}
			
			// Any exception in status setup is ignored, such as a row without a StampStatus column
			// or a null member, and the member is returned as it stands, possibly null.
			try
			{
				EObjectStatus status = (EObjectStatus) (Convert.ToInt32(dr["StampStatus"]));
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch(Exception)
			{
			}
			return member;
		}
		
		#endregion

		#region Add
		public ApplicationBookingData Add()
		{
			// Generates a fresh Guid and delegates to the keyed overload.
			return this.Add(Guid.NewGuid());
		}
		
		public ApplicationBookingData Add(System.Guid id)
		{
			// OnAccess runs before the read-only check, so it also runs when Add then throws.
			OnAccess();

			ApplicationBookingData newObj = null;
			if (!this.IsReadOnly)
			{
				ApplicationBookingData member = this.Root().Factory.CreateApplicationBookingData(id, this, this.IsReadOnly);
				// A null from the factory leaves the collection unchanged and is returned as null.
				if (member != null)
				{
					member.InitStatus(EObjectStatus.New, true);
					// Needs a non-null parent, and gives the new member the parent's
					// identification.
					member.IDApplicationBookingStore = this.m_Parent.Identification();
					member.PostInitialize();
					// The member joins the collection only after its New status, parent id and
					// PostInitialize are in place.
					this.AddMemberToCollection(member);
					newObj = member;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return newObj;
		}

		#endregion

	}
}
