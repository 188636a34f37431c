using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree {
	#region Collection class for ApplicationBookingType
	/// <summary>
	/// A strongly-typed collection of <see cref="AlnoLix.Tree.ApplicationBookingType"/> instances. 
	/// </summary>
	/// <remarks>
	/// <para>
	/// To create a new instance of this class use the Factory: <see cref="AlnoLix.Tree.TreeFactory.CreateApplicationBookingTypes()"/>.
	/// </para>
	/// </remarks>
	/// <seealso cref="AlnoLix.Tree.ApplicationBookingType"/>
	public class ApplicationBookingTypes : DataCollectionBase {
		#region Constructor
		/// <summary>
		/// This constructor is used by the framework.
		/// </summary>
		protected internal ApplicationBookingTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }
		#endregion

		#region Indexers
		/// <summary>
		/// Retrieves a member by the specified index.
		/// </summary>
		public new ApplicationBookingType this[Guid key] {
			// The lookup returns null for an unknown key unless the root is set to throw on a
			// missing member.
			get {
        		CheckTimeStamp();
				OnAccess();
				object obj = this.m_diction[key];
				if (obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ApplicationBookingType) obj;
			}

		}

		/// <summary>
		/// Retrieves a member by the specified index.
		/// </summary>
		public new ApplicationBookingType this[int Index] {
			get {
				int i = -1;
				ApplicationBookingType o = null;
				// Without an order list, position follows the dictionary's enumeration order,
				// which is not insertion order and can change as members are added.
				if (this.m_orderlist == null) {
					ApplicationBookingTypesEnumerator Enum = GetEnumerator();
					while (Enum.MoveNext()) {
						i++;
						o = Enum.Current;
						if (i == Index) {
							return o;
						}
					}
				}
				else {
					// When the index is past the known order, members missing from the order list
					// are appended at the end so newly added members get positions before the
					// lookup.
					if (!(Index < this.m_orderlist.Count)){
						DataObjectBase member;
						Guid key;
						foreach (DictionaryEntry entry in m_diction) {
							member = (DataObjectBase) entry.Value;
							key = member.Identification();
							if (!this.m_orderlist.ContainsValue(key))
								this.m_orderlist.Add(this.m_orderlist.Count, member.Identification());
						}
					}
					if (Index < this.m_orderlist.Count) {
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				// An out-of-range or negative index yields null rather than an exception.
				return null;
			}
		}

		/// <summary>
		/// Returns the enumerator
		/// </summary>
		public new ApplicationBookingTypesEnumerator GetEnumerator() {
			CheckTimeStamp();
			OnAccess();
      		return new ApplicationBookingTypesEnumerator(base.GetEnumerator());
		}
		#endregion 

		#region Member interface

		/// <summary>
		/// Retrieves member objects that are currently in the trashcan.
		/// </summary>
		public new ApplicationBookingTypes RummageTrashcan() {
			CheckTimeStamp();
			OnAccess();
			// The trash list is read-only, has no parent and shares this collection's root and
			// filter, so a refresh reads the same rows as this collection.
			ApplicationBookingTypes list = new ApplicationBookingTypes(null, true);
			list.m_isTrash = true;
			list.Root(this.Root());
			list.m_WhereClause = m_WhereClause;
			
			foreach(DictionaryEntry entry in m_trashcan) {
				ApplicationBookingType d=(ApplicationBookingType)entry.Value;
				if (d!=null)
					list.m_diction.Add(d.Identification(), d);
			}

			

			// Only when nothing is cached does it fall back to the database, and the loaded
			// members are copied into the trashcan so the next call is served from memory.
			if (list.Count == 0) {
				try {
					list.Refresh(true);

					foreach(DataObjectBase member in list) {
						m_trashcan[member.Identification()]=member;
					}
				}
				catch(Exception e) {
					// A failed reload is logged and swallowed, so the caller sees null as if the
					// trashcan were empty.
					Log.LOG.WriteError(e);
				}
			}
				
			// An empty trashcan is reported as null, not as an empty collection.
			if(list.Count == 0)
				return null;
				
			return list;
		}

		/// <summary>
		/// Retrieves a member by a specified name.
		/// A runtime error is thrown if an attempt is made to retrieve a member object with the name that is not in the collection. 
		/// </summary>
		/// <param name='memberName'>The name of the member.</param>
		public ApplicationBookingType this[string memberName] {
			get {
				CheckTimeStamp();
				OnAccess();
				ApplicationBookingType ret = Name(memberName);
				if (ret == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return ret;
			}
		}

		/// <summary>
		/// Creates a boolean true or false indicating whether the item you are looking for, is a member of the collection
		/// </summary>
		/// <param name='name'>The member you are looking for</param>
		/// <returns>True or False</returns>
		public bool ContainsName(string name) {
			return Name(name) != null;
		}

		/// <summary>
		/// Retrieves a member by a specified name. Null is returned if the specified name does not exist in the collection.
		/// </summary>
		/// <param name='membername'>The name of the member </param>
		private ApplicationBookingType Name(string membername) {
			// A null name never matches, even a member whose name is null.
			if (membername==null) return null;
			
			ApplicationBookingType member=null;

			ApplicationBookingTypesEnumerator posEnum = GetEnumerator();
			while(posEnum.MoveNext()) {
				member = posEnum.Current;
				// Names compare case-insensitively using the current culture's upper-casing, and
				// the first match in enumeration order wins when names repeat.
				if (member!=null && member.Name!=null && member.Name.ToUpper().Equals(membername.ToUpper()))
					return member;
			}
			
			return null;
		}

		/// <summary>
		/// Retrieves a member by the specified enum key.
		/// </summary>
		/// <param name='enumKey'>The enum value identifying the member.</param>
		public ApplicationBookingType this[EApplicationBookingType enumKey] {
			get {
				// The enum value is mapped to a fixed ID and then looked up like any Guid key, so
				// the same missing-member rule applies.
				Guid id = ApplicationBookingType.GetEnumID(enumKey);
				return this[id];
			}
		}

		#endregion
		
		#region Enumerator
		/// <summary>
		/// An enumerator
		/// </summary>
		public class ApplicationBookingTypesEnumerator {
			private IEnumerator baseEnumerator;

			/// <summary>
			/// An enumerator
			/// </summary>
      		public ApplicationBookingTypesEnumerator(IEnumerator baseEnum) {
        		this.baseEnumerator = baseEnum;
      		}

			/// <summary>
			/// Moves to the next item in the enumerator
			/// </summary>
			public bool MoveNext() {
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Returns the next item in the enumerator
			/// </summary>
      		public ApplicationBookingType Current {
				get {
					object current = baseEnumerator.Current;
					// Each base item is a dictionary entry; only its value is the member.
					return (ApplicationBookingType) ((DictionaryEntry) current).Value;
				}
			}

			/// <summary>
			/// Resets the enumerator
			/// </summary>
			public void Reset() {
				baseEnumerator.Reset();
			}
		}
		#endregion 
		
		#region Generic data management

		/// <summary>
		/// Returns the name of the database object represented by this collection.
		/// </summary>
		public override string ObjectType() {
      		return "ApplicationBookingType";
		}
		
		internal override string IdentificationColumn() {
			return "ID";
		}

		internal override bool IsSsoMember() {
			return false;
		}

		internal override bool MultipleParentType() {
			return true;
		}
		
		internal override bool CheckoutEnabled() {
			return false;
		}

    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      // The ID column is parsed from its text form, so a row whose ID is not a valid Guid string
      // throws here.
      Guid ID = new Guid(dr[IdentificationColumn()].ToString());
      ApplicationBookingType newMember = this.Root().Factory.CreateApplicationBookingType(ID, this, IsReadOnly);
      // A member already valid or checked out keeps its in-memory state and is not overwritten
      // from the row.
      if (newMember != null && !newMember.IsValid && !newMember.IsCheckedout) 
      {
        newMember.Refresh(dr);
      }
      try
      {
        // Booking types always start with no status, since these rows carry no stamp status column
        // for this type.
        EObjectStatus eObjectStatus = EObjectStatus.New;
        newMember.InitStatus(eObjectStatus, false);

        newMember.PostInitialize();
      }catch(Exception)
      {
      }

      // Errors while setting status or post-initialising are swallowed, so the member is returned
      // even if those steps failed.
      return newMember;
    }
		#endregion 

		#region Add New Collection Member

		/// <summary>
		/// Creates a new <see cref="AlnoLix.Tree.ApplicationBookingType"/> instance and adds it to the collection using a generated ID
		/// </summary>
		public ApplicationBookingType Add() {
			return Add(Guid.NewGuid());
		}


		/// <summary>
		/// Creates a new <see cref="AlnoLix.Tree.ApplicationBookingType"/> instance and adds it to the collection using a specified ID
		/// </summary>
		/// <param name="id">The self referencing key.</param>
		public ApplicationBookingType Add(Guid id) {
			OnAccess();
    			ApplicationBookingType member = null;
			// New members can only be added to a writable collection; a read-only one throws
			// instead of returning null.
			if (!IsReadOnly) {
				ApplicationBookingType newMember = this.Root().Factory.CreateApplicationBookingType(id, this, IsReadOnly);
				
				if (newMember != null) {
					// Status is set to new before adding, so the member is inserted rather than
					// updated on save.
					newMember.InitStatus(EObjectStatus.New, true);
					newMember.PostInitialize();
					AddMemberToCollection(newMember);
					member = newMember;
				}
			}
			else throw new CollectionIsReadOnlyException(ObjectType());

			return member;
		}

		
		#endregion 
	}
	#endregion

}
