using AlnoLix.Tools.Log;
using System;
using System.Collections.Generic;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Object of the ApplicationPlanningPreferredRoles collection.
	/// </summary>
	public class ApplicationPlanningPreferredRoles : DataCollectionBase
	{
		/// <summary>
		/// The collection can be created read-only. Add then throws, and members built from rows
		/// get the same flag.
		/// </summary>
		protected internal ApplicationPlanningPreferredRoles(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Returns the object, with the specified key, from the collection.
		/// </summary>
		/// <param name="key">Key to find.</param>
		public new ApplicationPlanningPreferredRole this[Guid key]
		{
			get
			{
				// Both checks run before the lookup, so every keyed read goes through the same
				// access path as enumeration.
				base.CheckTimeStamp();
				this.OnAccess();

				// A missing key gives null here rather than an exception, so the null test below
				// decides what the caller sees.
				object tmpObject = m_diction[key];
				// if this object does not exist in our collection
				if (tmpObject == null)
				{
					// check if we want to throw a key not found exception
					if (this.Root().IndexerThrowsException)
					{
						// This throws only when the root asks for it. Otherwise a missing member
						// comes back as null.
						throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
					}
				}

				return (ApplicationPlanningPreferredRole)tmpObject;
			}
		}

		/// <summary>
		/// Returns the object, with the specified index, from the collection.
		/// </summary>
		/// <param name="Index">The index of the requested object.</param>
		public new ApplicationPlanningPreferredRole this[int Index]
		{
			get
			{
				// Starting at -1 means the first member visited has position 0.
				int i = -1;
				ApplicationPlanningPreferredRole currentPlanningPreferredRole = null;
				// With no order list, the position follows the dictionary's enumeration order.
				// That order is not sorted by key or by insertion.
				if (m_orderlist == null)
				{
					for (ApplicationPlanningPreferredRolesEnumerator Enum = this.GetEnumerator(); Enum.MoveNext(); )
					{
						i = i + 1;
						currentPlanningPreferredRole = Enum.Current;
						if (i == Index)
						{
							// Negative or too-large positions never match, so the walk ends and
							// null is returned.
							return currentPlanningPreferredRole;
						}
					}
				}
				else
				{
					// The order list can lag behind the dictionary. Members not yet listed are
					// appended before the position is used.
					if (Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry element in m_diction)
						{

							currentPlanningPreferredRole = (ApplicationPlanningPreferredRole)element.Value;
							Guid currentID = currentPlanningPreferredRole.Identification();
							if (!m_orderlist.ContainsValue(currentID))
							{
								// New entries are keyed by the current count, so positions stay
								// consecutive. For example, with 3 listed and 5 held, the two
								// missing members get positions 3 and 4.
								m_orderlist.Add(m_orderlist.Count, currentPlanningPreferredRole.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// This goes through the key indexer, so a listed ID whose member is gone
						// may throw, depending on the root setting.
						return this[id];
					}
				}

				return null;
			}
		}

		public ApplicationPlanningPreferredRolesEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			return new ApplicationPlanningPreferredRolesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Returns all the deleted objects for this collection.
		/// </summary>
		public ApplicationPlanningPreferredRoles RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			// The trash view has no parent and is read-only. It only reads deleted members and
			// never adds them.
			ApplicationPlanningPreferredRoles NewApplicationPlanningPreferredRoles = new ApplicationPlanningPreferredRoles(null, true);

			NewApplicationPlanningPreferredRoles.m_isTrash = true;
			// It shares the root and the filter so that Refresh loads the same scope of deleted
			// rows.
			NewApplicationPlanningPreferredRoles.Root(this.Root());
			NewApplicationPlanningPreferredRoles.m_WhereClause = m_WhereClause;

			// Members already cached in the trash store are used first. The database is read only
			// when none are cached.
			foreach (object I in m_trashcan)
			{
				ApplicationPlanningPreferredRole newPlanningPreferredRole = (ApplicationPlanningPreferredRole)((System.Collections.DictionaryEntry)I).Value;
				if (!(newPlanningPreferredRole == null))
				{
					NewApplicationPlanningPreferredRoles.m_diction.Add(newPlanningPreferredRole.Identification(), newPlanningPreferredRole);
				}
			}


			if (NewApplicationPlanningPreferredRoles.Count == 0)
			{
				try
				{
					NewApplicationPlanningPreferredRoles.Refresh(true);
					foreach (DataObjectBase trashObject in NewApplicationPlanningPreferredRoles)
					{
						// Loaded members go into the trash store, so the next call is served from
						// it without a database read.
						m_trashcan[trashObject.Identification()] = trashObject;
					}
				}
				catch (Exception ex)
				{
					// A failed load is logged, not raised, and the call then returns null.
					LOG.WriteError(ex);
				}
			}
			// Callers get null instead of an empty collection.
			if (NewApplicationPlanningPreferredRoles.Count == 0)
			{
				return null;
			}
			return NewApplicationPlanningPreferredRoles;
		}

		/// <summary>
		/// The type of object this collection contains.
		/// </summary>
		public override string ObjectType()
		{
			return "PreferredModelRoleAuthorizationObject";
		}

		internal override string IdentificationColumn()
		{
			return "ID";
		}

		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <summary>
		/// Tells if this collection belongs to an object with multiple parent types.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		internal override bool CheckoutEnabled()
		{
			return true;
		}

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column must hold text that parses as a Guid.
			Guid tmpTypeId = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanningPreferredRole tmpObj = this.Root().Factory.CreateApplicationPlanningPreferredRole(tmpTypeId, this, this.IsReadOnly);
			if (tmpObj != null)
			{
				// A member that is checked out keeps its in-memory state and is not overwritten by
				// the row.
				if (!tmpObj.IsValid && !tmpObj.IsCheckedout)
					tmpObj.Refresh(dr);
			}
			try
			{
				// StampStatus is read as an integer and cast to the status enum.
				AlnoLix.ServerAPI.Database.EObjectStatus ObjStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				tmpObj.InitStatus(ObjStatus, false);
				tmpObj.PostInitialize();
			}
			catch (Exception)
			{ }
			return tmpObj;
		}


		/// <summary>
		/// Creates and adds a new object to the collection.
		/// </summary>
		public ApplicationPlanningPreferredRole Add()
		{
			// Each call gets a fresh Guid key.
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Creates and adds a new object to the collection.
		/// </summary>
		/// <param name="id">Key for the new object.</param>
		public ApplicationPlanningPreferredRole Add(Guid id)
		{
			this.OnAccess();
			ApplicationPlanningPreferredRole newPlanningPreferredRole = null;
			if (!this.IsReadOnly)
			{
				// Members created here are never read-only, because read-only collections throw in
				// the branch below.
				newPlanningPreferredRole = this.Root().Factory.CreateApplicationPlanningPreferredRole(id, this, this.IsReadOnly);
				if (newPlanningPreferredRole != null)
				{
					// The member is marked New before its parent link is set and before
					// PostInitialize runs.
					newPlanningPreferredRole.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

					if (this.m_Parent is ApplicationPlanning)
					{
						// The parent link is set only when the parent is an ApplicationPlanning.
						// Any other parent type leaves it unset.
						newPlanningPreferredRole.ApplicationPlanning = (ApplicationPlanning)this.m_Parent;
					}

					newPlanningPreferredRole.PostInitialize();
					// The member is added to the collection only after it is fully initialised.
					this.AddMemberToCollection(newPlanningPreferredRole);
					return newPlanningPreferredRole;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			// This is reached only when the factory returns null.
			return null;
		}


		/// <summary>
		/// A type safe enumerator.
		/// </summary>
		public class ApplicationPlanningPreferredRolesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ApplicationPlanningPreferredRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves to the next element inside the collection. Returns false on EOC.
			/// </summary>
			/// <returns>Returns false on EOC</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Returns the current object.
			/// </summary>
			public ApplicationPlanningPreferredRole Current
			{
				get
				{
					object temp = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, and the member is the
					// Value of each pair.
					return (ApplicationPlanningPreferredRole)((System.Collections.DictionaryEntry)temp).Value;
				}
			}

			/// <summary>
			/// Resets the enumerator to the beginning of the collection.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
