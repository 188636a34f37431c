using AlnoLix.Tools.Log;
using System;
using System.Collections.Generic;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Object of the ApplicationParticipationEquitys collection.
	/// </summary>
	public class ApplicationParticipationEquitys : DataCollectionBase
	{
		/// <summary>
		/// The collection can be created read-only. Add then throws, and members built from rows
		/// get the same flag.
		/// </summary>
		protected internal ApplicationParticipationEquitys(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Returns the object, with the specified key, from the collection.
		/// </summary>
		/// <param name="key">Key to find.</param>
		public new ApplicationParticipationEquity this[Guid key]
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

				return (ApplicationParticipationEquity)tmpObject;
			}
		}

		/// <summary>
		/// Returns the object, with the specified index, from the collection.
		/// </summary>
		/// <param name="Index">The index of the requested object.</param>
		public new ApplicationParticipationEquity this[int Index]
		{
			get
			{
				// Starting at -1 means the first member visited has position 0.
				int i = -1;
				ApplicationParticipationEquity currentPartEquity = null;
				// With no order list, the position follows the dictionary's enumeration order,
				// which is not sorted.
				if (m_orderlist == null)
				{
					for (ApplicationParticipationEquitysEnumerator Enum = this.GetEnumerator(); Enum.MoveNext(); )
					{
						i = i + 1;
						currentPartEquity = Enum.Current;
						if (i == Index)
						{
							// Negative or too-large positions never match, so the walk ends and
							// null is returned.
							return currentPartEquity;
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

							currentPartEquity = (ApplicationParticipationEquity)element.Value;
							Guid currentID = currentPartEquity.Identification();
							if (!m_orderlist.ContainsValue(currentID))
							{
								// New entries are keyed by the current count, so positions stay
								// consecutive. For example, with 3 listed and 5 held, the two
								// missing members get positions 3 and 4.
								m_orderlist.Add(m_orderlist.Count, currentPartEquity.Identification());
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

		public ApplicationParticipationEquitysEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			return new ApplicationParticipationEquitysEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Returns all the deleted objects for this collection.
		/// </summary>
		public ApplicationParticipationEquitys RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			// The trash view has no parent and is read-only. It only reads deleted members.
			ApplicationParticipationEquitys NewApplicationParticipationEquitys = new ApplicationParticipationEquitys(null, true);

			NewApplicationParticipationEquitys.m_isTrash = true;
			// It shares the root and the filter so that Refresh loads the same scope of deleted
			// rows.
			NewApplicationParticipationEquitys.Root(this.Root());
			NewApplicationParticipationEquitys.m_WhereClause = m_WhereClause;

			// Cached trash members are used first. The database is read only when none are cached.
			foreach (object I in m_trashcan)
			{
				ApplicationParticipationEquity newPartEquity = (ApplicationParticipationEquity)((System.Collections.DictionaryEntry)I).Value;
				if (!(newPartEquity == null))
				{
					NewApplicationParticipationEquitys.m_diction.Add(newPartEquity.Identification(), newPartEquity);
				}
			}


			if (NewApplicationParticipationEquitys.Count == 0)
			{
				try
				{
					NewApplicationParticipationEquitys.Refresh(true);
					foreach (DataObjectBase trashObject in NewApplicationParticipationEquitys)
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
			if (NewApplicationParticipationEquitys.Count == 0)
			{
				return null;
			}
			return NewApplicationParticipationEquitys;
		}

		/// <summary>
		/// The type of object this collection contains.
		/// </summary>
		public override string ObjectType()
		{
			return "ApplicationParticipationEquity";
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

		internal ApplicationParticipationChange Parent
		{
			get
			{
				// This cast assumes the parent is an ApplicationParticipationChange. Another
				// parent type makes this property throw.
				return (ApplicationParticipationChange)m_Parent;
			}
		}

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column must hold text that parses as a Guid.
			Guid tmpTypeId = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationParticipationEquity tmpObj = this.Root().Factory.CreateApplicationParticipationEquity(tmpTypeId, this, this.IsReadOnly);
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
		public ApplicationParticipationEquity Add()
		{
			// Each call gets a fresh Guid key.
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Creates and adds a new object to the collection.
		/// </summary>
		/// <param name="id">Key for the new object.</param>
		public ApplicationParticipationEquity Add(Guid id)
		{
			this.OnAccess();
			ApplicationParticipationEquity newPartEquity = null;
			if (!this.IsReadOnly)
			{
				newPartEquity = this.Root().Factory.CreateApplicationParticipationEquity(id, this, this.IsReadOnly);
				if (newPartEquity != null)
				{
					// The member is marked New before IDPartChange is set and before
					// PostInitialize runs.
					newPartEquity.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The new member is tied to its parent change through the parent's
					// identification.
					newPartEquity.IDPartChange = m_Parent.Identification();

					newPartEquity.PostInitialize();
					// The member is added to the collection only after it is fully initialised.
					this.AddMemberToCollection(newPartEquity);
					return newPartEquity;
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
		public class ApplicationParticipationEquitysEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ApplicationParticipationEquitysEnumerator(System.Collections.IEnumerator baseEnum)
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
			public ApplicationParticipationEquity Current
			{
				get
				{
					object temp = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, and the member is the
					// Value of each pair.
					return (ApplicationParticipationEquity)((System.Collections.DictionaryEntry)temp).Value;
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
