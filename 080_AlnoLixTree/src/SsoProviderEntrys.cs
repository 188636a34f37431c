using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.SSOAuthentication;
using AlnoLix.ServerAPI.Ssl;

namespace AlnoLix.Tree
{
	/// <summary>
	///	SsoProviderEntrys CSLA .NET collection is a folder in DIWA {Business Tier}.
	/// Inherits from DataCollectionBase abstract class, which implements the framework
	/// for self-deserialization and DIWA infrastructure.
	/// </summary>
	public class SsoProviderEntrys : DataCollectionBase
	{

		#region Constructors

		/// <summary>
		/// Use the Init method to initialize this collection.
		/// </summary>
		protected internal SsoProviderEntrys(DataObjectBase Parent, bool ReadOnly)
			:
			base(Parent,ReadOnly)
		{
		}

		#endregion		


		#region Getters and enumerators

		/// <summary>
		/// Returns the SsoProviderEntry from the collection with the specified ID.
		/// </summary>
		/// <param name="key">The ID of the object to retrieve.</param>
		/// <returns><c>SsoProviderEntry</c></returns>
		public SsoProviderEntry this[System.Guid key] 
		{
			get 
			{
				// The timestamp is checked and the collection loaded before the lookup, so the
				// result reflects current data.
				CheckTimeStamp();
				OnAccess();
				// The Hashtable indexer returns null for a missing key instead of throwing.
				object member = this.m_diction[key];
				// Throw an exception to make sure we get run-time warning if member doesn't exist in collection.
				if (member == null && this.Root().IndexerThrowsException)
				{
					throw new AlnoLix.Tree.MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (AlnoLix.Tree.SsoProviderEntry) member;
			}
		}

		/// <summary>
		/// Returns the SsoProviderEntry at the specified position.
		/// </summary>
		public SsoProviderEntry this[int Index] 
		{
			get 
			{
				int i = -1;

				SsoProviderEntry SsoProviderEntry = null;

				// Without an order list, position follows hash order and each call scans from the
				// start.
				if (m_orderlist == null) 
				{
					SsoProviderEntrys.SsoProviderEntrysEnumerator enu = this.GetEnumerator();
					while (enu.MoveNext ()) 
					{
						i++;
						SsoProviderEntry = enu.Current;
						if ( i == Index )
							return SsoProviderEntry;
					}
				}
				else 
				{
					// Add missing orderlist items because new items can be added
					if (Index >= m_orderlist.Count)
					{
						DataObjectBase member;
						System.Guid idMember;
						foreach (DictionaryEntry entry in this.m_diction)
						{
							member = (DataObjectBase)entry.Value;
							idMember = member.Identification();
							if (!m_orderlist.ContainsValue(idMember)) 
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}

					// Use orderlist to get object
					if (Index < m_orderlist.Count)
					{
						// Goes through the Guid indexer, so a missing member can throw when
						// IndexerThrowsException is set.
						System.Guid id = m_orderlist[Index];
						return this[id]; 
					}
				}
				// An index out of range returns null.
				return null;
			}
		}


		/// <summary>
		/// Returns a CSLA safe SsoProviderEntrys enumerator used by foreach.
		/// </summary>
		/// <returns>Enumerator</returns>
		public SsoProviderEntrys.SsoProviderEntrysEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoProviderEntrys.SsoProviderEntrysEnumerator(base.GetEnumerator());
		}

		#endregion


		#region Trashcan

		/// <summary>
		/// Returns a new DIWA object collection with objects marked for delete.
		/// </summary>
		/// <returns>SsoProviderEntry DIWA object collection</returns>
		public SsoProviderEntrys RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// Read-only and without a parent, so entries taken from the trash cannot be added to
			// or saved through it.
			SsoProviderEntrys trashcol = new SsoProviderEntrys (null, true);
			trashcol.m_isTrash = true;
			trashcol.Root(this.Root());
			// The same where clause is kept, so the database refresh returns only the deleted rows
			// that belong to this collection.
			trashcol.m_WhereClause = m_WhereClause;

			// Entries may still be empty placeholders holding only an ID. Those are skipped until
			// a refresh fills them.
			foreach (DictionaryEntry entry in this.m_trashcan)
			{
				//Only IDs in trashcan
				SsoProviderEntry SsoProviderEntry = (SsoProviderEntry)entry.Value;
				// SsoProviderEntry is null until a refresh is done. The where-clause is applied on database level.
				// The programmer may iterate over this collection even if the refresh through RummageTrashcan is not done.
				if ( SsoProviderEntry != null )
					trashcol.m_diction.Add(SsoProviderEntry.Identification(), SsoProviderEntry);
			}

			// Load trashcan
			if (trashcol.Count == 0) 
			{
				try 
				{
					// Repopulate deleted items directly, Root().Refresh(trashcol) doesn't work
					trashcol.Refresh(true);

					// The trashcan cache is emptied if an exception is raised while refreshing such that trashcan gets populated here
					foreach (SsoProviderEntry SsoProviderEntry in trashcol)
					{
						// The loaded entries are written back so the next call can skip the
						// database.
						this.m_trashcan[SsoProviderEntry.Identification()] = SsoProviderEntry;
					}
				}
				catch (Exception ex) { AlnoLix.Tools.Log.LOG.WriteError(ex); }
			}

			// Return collection
			if (trashcol.Count == 0)
				return null;
			else
				return trashcol;
		}
		#endregion
		
		#region Meta information on collection class and contained object

		/// <summary>
		/// Returns the object type of the members in the collection.
		/// </summary>
		/// <returns>given type as string</returns>
		public override string ObjectType()
		{
			return "SsoProviderEntry";
		}

		/// <summary>
		/// Returns the database column name of the ID member.
		/// </summary>
		/// <returns>given type as string</returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// SSO object
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			// True marks provider entries as part of the SSO object group.
			return true;
		}

		/// <summary>
		/// If true, method <c>Root().Add(ParentObject, ChildObject)</c> is allowed in the member-level Add-method for the collection.
		/// </summary>
		/// <returns>true if multiple parenttypes is allowed</returns>
		internal override bool MultipleParentType()
		{
			return true;
		}


		/// <summary>
		/// Tells whether or not child objecttypes are allowed to do checkout.
		/// True requires no manually configuration of collection, obviously.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}


		#endregion

		
		#region Create a new member for the collection
		
		/// <summary>
		/// Returns a new instance of SsoProviderEntry and initialize it with the DataRow.
		/// </summary>
		/// <param name="dr">Datarow to initialize member</param>
		/// <returns><c>SsoProviderEntry</c></returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{

			// Create a SsoProviderEntry.
			System.Guid id = new System.Guid (dr[IdentificationColumn()].ToString());
			SsoProviderEntry SsoProviderEntry = this.Root().Factory.CreateSsoProviderEntry(id, this, IsReadOnly);
			// Valid or checked-out instances are not refreshed, so local changes and checkouts are
			// not overwritten by the row.
			if (SsoProviderEntry != null && !SsoProviderEntry.IsValid && !SsoProviderEntry.IsCheckedout)
			{
				SsoProviderEntry.Refresh(dr);
			}
			try 
			{
				// The row may have no StampStatus column. The exception is swallowed and the
				// member is returned without a status. A null factory result also ends up here.
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				SsoProviderEntry.InitStatus(status, false);
				SsoProviderEntry.PostInitialize();
			}
			catch (Exception) { }
			return SsoProviderEntry;
		}
		#endregion

		#region Creation of a new SsoProviderEntry
		
		/// <summary>
		/// Adds a new SsoProviderEntry to the collection. Method uses generated id.
		/// </summary>
		/// <returns>SsoProviderEntry</returns>
		public SsoProviderEntry Add()
		{
			// A new random ID is generated on each call.
			return Add(System.Guid.NewGuid());
		}


		/// <summary>
		/// Adds a new SsoProviderEntry to the collection.
		/// </summary>
		/// <param name="id">ID of the new member</param>
		/// <returns></returns>
		public SsoProviderEntry Add(System.Guid id)
		{
			OnAccess();
			SsoProviderEntry SsoProviderEntry = null;
			// A read-only collection throws instead of returning null.
			if (!this.IsReadOnly) 
			{
				SsoProviderEntry = this.Root().Factory.CreateSsoProviderEntry(id, this, IsReadOnly);
				if (SsoProviderEntry != null)
				{
					// Initialize Status
					SsoProviderEntry.InitStatus(EObjectStatus.New, true);
					SsoProviderEntry.PostInitialize();
					// Added after initialization, so the collection never holds a member without a
					// status.
					AddMemberToCollection(SsoProviderEntry);
				}
			}
			else 
			{
				throw new AlnoLix.Tree.CollectionIsReadOnlyException(this.ObjectType());
			}
			return SsoProviderEntry;
		}

		#endregion

		#region Inner Enumerator

		/// <summary>
		/// CSLA safe SsoProviderEntry enumerator
		/// </summary>
		public class SsoProviderEntrysEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoProviderEntrysEnumerator (IEnumerator baseEnum) 
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext () 
			{
				return this.baseEnumerator.MoveNext ();
			}

			/// <summary>
			/// Return current SsoProviderEntry object.
			/// </summary>
			public SsoProviderEntry Current 
			{
				get 
				{
					object temp = this.baseEnumerator.Current;
					// As in the other enumerators, the member is the Value of the DictionaryEntry.
					return (SsoProviderEntry) ((DictionaryEntry) (temp)).Value;
				}
			}


			public void Reset () { this.baseEnumerator.Reset (); }
		}
		#endregion

	}
}
