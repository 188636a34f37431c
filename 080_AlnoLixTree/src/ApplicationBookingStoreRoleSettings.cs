using AlnoLix.Tools.Log;
using System;
using System.Collections.Generic;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Object of the ApplicationBookingStoreRoleSettings collection.
	/// </summary>
	public class ApplicationBookingStoreRoleSettings : DataCollectionBase
	{
		/// <summary>
		/// The collection can be created read-only. Add then throws, and members built from rows
		/// get the same flag.
		/// </summary>
		protected internal ApplicationBookingStoreRoleSettings(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Returns the object, with the specified key, from the collection.
		/// </summary>
		/// <param name="key">Key to find.</param>
		public new ApplicationBookingStoreRoleSetting this[Guid key]
		{
			get
			{
				base.CheckTimeStamp();
				this.OnAccess();

				// A missing key gives null here, so the null test below decides what the caller
				// sees.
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

				return (ApplicationBookingStoreRoleSetting)tmpObject;
			}
		}

		/// <summary>
		/// Returns the object, with the specified index, from the collection.
		/// </summary>
		/// <param name="Index">The index of the requested object.</param>
		public new ApplicationBookingStoreRoleSetting this[int Index]
		{
			get
			{
				// Starting at -1 means the first member visited has position 0.
				int i = -1;
				ApplicationBookingStoreRoleSetting currentRoleSettings = null;
				// With no order list, the position follows the dictionary's enumeration order,
				// which is not sorted.
				if (m_orderlist == null)
				{
					for (ApplicationBookingStoreRoleSettingsEnumerator Enum = this.GetEnumerator(); Enum.MoveNext(); )
					{
						i = i + 1;
						currentRoleSettings = Enum.Current;
						if (i == Index)
						{
							// Negative or too-large positions never match, so the walk ends and
							// null is returned.
							return currentRoleSettings;
						}
					}
				}
				else
				{
					// The order list can lag behind the dictionary. Unlisted members are appended
					// before the position is used.
					if (Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry element in m_diction)
						{

							currentRoleSettings = (ApplicationBookingStoreRoleSetting)element.Value;
							Guid currentID = currentRoleSettings.Identification();
							if (!m_orderlist.ContainsValue(currentID))
							{
								// New entries are keyed by the current count, so positions stay
								// consecutive. For example, with 3 listed and 5 held, the two
								// missing members get positions 3 and 4.
								m_orderlist.Add(m_orderlist.Count, currentRoleSettings.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// This goes through the key indexer, so a stale ID may throw, depending on
						// the root setting.
						return this[id];
					}
				}

				return null;
			}
		}

		public ApplicationBookingStoreRoleSettingsEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			return new ApplicationBookingStoreRoleSettingsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Returns all the deleted objects for this collection.
		/// </summary>
		public ApplicationBookingStoreRoleSettings RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			// The trash view has no parent and is read-only. It only reads deleted members.
			ApplicationBookingStoreRoleSettings NewApplicationBookingStoreRoleSettings = new ApplicationBookingStoreRoleSettings(null, true);

			NewApplicationBookingStoreRoleSettings.m_isTrash = true;
			// It shares the root and the filter so that Refresh loads the same scope of deleted
			// rows.
			NewApplicationBookingStoreRoleSettings.Root(this.Root());
			NewApplicationBookingStoreRoleSettings.m_WhereClause = m_WhereClause;

			// Cached trash members are used first. The database is read only when none are cached.
			foreach (object I in m_trashcan)
			{
				ApplicationBookingStoreRoleSetting ProjectOrModelRoleSetting = (ApplicationBookingStoreRoleSetting)((System.Collections.DictionaryEntry)I).Value;
				if (!(ProjectOrModelRoleSetting == null))
				{
					NewApplicationBookingStoreRoleSettings.m_diction.Add(ProjectOrModelRoleSetting.Identification(), ProjectOrModelRoleSetting);
				}
			}


			if (NewApplicationBookingStoreRoleSettings.Count == 0)
			{
				try
				{
					NewApplicationBookingStoreRoleSettings.Refresh(true);
					foreach (DataObjectBase trashObject in NewApplicationBookingStoreRoleSettings)
					{
						// Loaded members are cached, so the next call skips the database read.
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
			if (NewApplicationBookingStoreRoleSettings.Count == 0)
			{
				return null;
			}
			return NewApplicationBookingStoreRoleSettings;
		}

		/// <summary>
		/// The type of object this collection contains.
		/// </summary>
		public override string ObjectType()
		{
			return "ProjectOrModelRoleSetting";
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

		internal ApplicationBookingStoreRole Parent
		{
			get
			{
				// This cast assumes the parent is an ApplicationBookingStoreRole. Another parent
				// type makes this property throw.
				return (ApplicationBookingStoreRole)m_Parent;
			}
		}

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column must hold text that parses as a Guid.
			Guid tmpTypeId = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationBookingStoreRoleSetting tmpObj = this.Root().Factory.CreateApplicationBookingStoreRoleSetting(tmpTypeId, this, this.IsReadOnly);
			if (tmpObj != null)
			{
				// A checked-out member keeps its in-memory state and is not overwritten by the
				// row.
				if (!tmpObj.IsValid && !tmpObj.IsCheckedout)
					tmpObj.Refresh(dr);
			}
			try
			{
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
		public ApplicationBookingStoreRoleSetting Add()
		{
			// Each call gets a fresh Guid key.
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Creates and adds a new object to the collection.
		/// </summary>
		/// <param name="id">Key for the new object.</param>
		public ApplicationBookingStoreRoleSetting Add(Guid id)
		{
			this.OnAccess();
			ApplicationBookingStoreRoleSetting newRoleSettings = null;
			if (!this.IsReadOnly)
			{
				newRoleSettings = this.Root().Factory.CreateApplicationBookingStoreRoleSetting(id, this, this.IsReadOnly);
				if (newRoleSettings != null)
				{
					// The member is marked New before IDRole is set and before PostInitialize
					// runs.
					newRoleSettings.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The new member is tied to its parent role through the parent's
					// identification.
					newRoleSettings.IDRole = m_Parent.Identification();

					newRoleSettings.PostInitialize();
					// The member is added to the collection only after it is fully initialised.
					this.AddMemberToCollection(newRoleSettings);
					return newRoleSettings;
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
		public class ApplicationBookingStoreRoleSettingsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ApplicationBookingStoreRoleSettingsEnumerator(System.Collections.IEnumerator baseEnum)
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
			public ApplicationBookingStoreRoleSetting Current
			{
				get
				{
					object temp = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, and the member is the
					// Value of each pair.
					return (ApplicationBookingStoreRoleSetting)((System.Collections.DictionaryEntry)temp).Value;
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
