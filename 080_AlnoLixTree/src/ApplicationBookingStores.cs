using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree {
	#region Collection class for ApplicationBookingStore
	/// <summary>
	/// A strongly-typed collection of <see cref="AlnoLix.Tree.ApplicationBookingStore"/> instances. 
	/// </summary>
	/// <remarks>
	/// <para>
	/// To create a new instance of this class use the Factory: <see cref="AlnoLix.Tree.TreeFactory.CreateApplicationBookingStores()"/>.
	/// </para>
	/// </remarks>
	/// <seealso cref="AlnoLix.Tree.ApplicationBookingStore"/>
	public class ApplicationBookingStores : DataCollectionBase {
		#region Constructor
		/// <summary>
		/// This constructor is used by the framework.
		/// </summary>
		protected internal ApplicationBookingStores(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }
		#endregion

		#region Indexers
		/// <summary>
		/// Retrieves a member by the specified index.
		/// </summary>
		public new ApplicationBookingStore this[Guid key] {
			// The lookup returns null for an unknown key unless the root is set to throw on a
			// missing member.
			get {
        		CheckTimeStamp();
				OnAccess();
				object obj = this.m_diction[key];
				if (obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ApplicationBookingStore) obj;
			}

		}

		/// <summary>
		/// Retrieves a member by the specified index.
		/// </summary>
		public new ApplicationBookingStore this[int Index] {
			get {
				int i = -1;
				ApplicationBookingStore o = null;
				// Without an order list, position follows the dictionary's enumeration order,
				// which is not insertion order.
				if (this.m_orderlist == null) {
					ApplicationBookingStoresEnumerator Enum = GetEnumerator();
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
					// are appended so new members get positions.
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
		public new ApplicationBookingStoresEnumerator GetEnumerator() {
			CheckTimeStamp();
			OnAccess();
      		return new ApplicationBookingStoresEnumerator(base.GetEnumerator());
		}
		#endregion 

		#region Member interface

		/// <summary>
		/// Retrieves member objects that are currently in the trashcan.
		/// </summary>
		public new ApplicationBookingStores RummageTrashcan() {
			CheckTimeStamp();
			OnAccess();
			// The trash list is read-only, parentless and uses this collection's root and filter,
			// so a refresh reads the same rows.
			ApplicationBookingStores list = new ApplicationBookingStores(null, true);
			list.m_isTrash = true;
			list.Root(this.Root());
			list.m_WhereClause = m_WhereClause;
			
			foreach(DictionaryEntry entry in m_trashcan) {
				ApplicationBookingStore d=(ApplicationBookingStore)entry.Value;
				if (d!=null)
					list.m_diction.Add(d.Identification(), d);
			}

			

			// The database is read only when nothing is cached; loaded members are copied into the
			// trashcan for later calls.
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
				
			if(list.Count == 0)
				return null;
				
			return list;
		}

		/// <summary>
		/// Retrieves a member by a specified name.
		/// A runtime error is thrown if an attempt is made to retrieve a member object with the name that is not in the collection. 
		/// </summary>
		/// <param name='memberName'>The name of the member.</param>
		public ApplicationBookingStore this[string memberName] {
			get {
				CheckTimeStamp();
				OnAccess();
				ApplicationBookingStore ret = Name(memberName);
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
		private ApplicationBookingStore Name(string membername) {
			if (membername==null) return null;
			
			ApplicationBookingStore member=null;

			ApplicationBookingStoresEnumerator posEnum = GetEnumerator();
			while(posEnum.MoveNext()) {
				member = posEnum.Current;
				// Names compare case-insensitively; with duplicate names the first in enumeration
				// order is returned.
				if (member!=null && member.Name!=null && member.Name.ToUpper().Equals(membername.ToUpper()))
					return member;
			}
			
			return null;
		}

		#endregion
		
		#region Enumerator
		/// <summary>
		/// An enumerator
		/// </summary>
		public class ApplicationBookingStoresEnumerator {
			private IEnumerator baseEnumerator;

			/// <summary>
			/// An enumerator
			/// </summary>
      		public ApplicationBookingStoresEnumerator(IEnumerator baseEnum) {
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
      		public ApplicationBookingStore Current {
				get {
					object current = baseEnumerator.Current;
					return (ApplicationBookingStore) ((DictionaryEntry) current).Value;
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
      		return "ApplicationBookingStore";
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
			// Unlike booking types, stores are checked out before editing, which lets checked-out
			// members keep unsaved changes on reload.
			return true;
		}

		/// <summary>
		/// The cast assumes the collection was created under a project; any other parent fails
		/// here.
		/// </summary>
		internal Project Parent {
			get {
				return (Project) this.m_Parent;
			}
		}

    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      Guid ID = new Guid(dr[IdentificationColumn()].ToString());
      ApplicationBookingStore newMember = this.Root().Factory.CreateApplicationBookingStore(ID, this, IsReadOnly);
      // Valid or checked-out members keep their in-memory state instead of being overwritten by
      // the row.
      if (newMember != null && !newMember.IsValid && !newMember.IsCheckedout) 
      {
        newMember.Refresh(dr);
      }
      try
      {
        // The stamp status comes from the row; a missing or non-numeric column throws and is
        // swallowed below, leaving status and post-initialisation unset.
        EObjectStatus eObjectStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
        newMember.InitStatus(eObjectStatus, false);

        newMember.PostInitialize();
      }catch(Exception)
      {
      }

      return newMember;
    }
		#endregion 

		#region Add New Collection Member

		/// <summary>
		/// Creates a new <see cref="AlnoLix.Tree.ApplicationBookingStore"/> instance and adds it to the collection using a generated ID
		/// </summary>
		public ApplicationBookingStore Add() {
			return Add(Guid.NewGuid());
		}


		/// <summary>
		/// Creates a new <see cref="AlnoLix.Tree.ApplicationBookingStore"/> instance and adds it to the collection using a specified ID
		/// </summary>
		/// <param name="id">The self referencing key.</param>
		public ApplicationBookingStore Add(Guid id) {
			OnAccess();
    			ApplicationBookingStore member = null;
			if (!IsReadOnly) {
				ApplicationBookingStore newMember = this.Root().Factory.CreateApplicationBookingStore(id, this, IsReadOnly);
				
				if (newMember != null) {
					newMember.InitStatus(EObjectStatus.New, true);
					// The owning project's ID is set before post-initialisation and before the
					// member joins the collection.
					newMember.IDProject = this.m_Parent.Identification();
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
