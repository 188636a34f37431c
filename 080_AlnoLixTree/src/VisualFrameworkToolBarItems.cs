using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// VisualFrameworkToolBarItemCollection is a collection class for VisualFrameworkToolBarItem that exposes the properties and methods described in the interface ITreeBase.VisualFrameworkToolBarItem::
	/// The class is inherited from DataCollectionBase and must implement a number of abstract methods in order to function.
	/// Collections are all containers of objects references and represent the foundation of object linkages.
	/// 
	/// A reference to a collection must be obtain through the factory method (Root.Factory.CreateVisualFrameworkToolBarItems())
	/// that will allow construction of the corresponding object. This method
	/// makes it possible to enable the use of several Backend Databases.
	/// </summary>
	public class VisualFrameworkToolBarItems: DataCollectionBase
	{
		/// <summary>
		/// VisualFrameworkToolBarItemCollection constructor.
		/// This constructor will only be called as a result of the Backend.Factory.CreateVisualFrameworkToolBarItemCollection() method which is
		/// as such a very important part of the framework.
		/// </summary>
		/// <param name="Parent">The parent of the collection</param>
		/// <param name="ReadOnly">Read-only of collection</param>
		protected internal VisualFrameworkToolBarItems(DataObjectBase Parent, bool ReadOnly) :  base(Parent, ReadOnly) {
		}
		/// <summary>
		/// Lookup a VisualFrameworkToolBarItem directly by use of the objects' identification (Guid) directly in the collection.
		/// </summary>
		/// <remarks>
		/// If the collection is not refreshed or does not contain the object - null will be returned.
		/// </remarks>
		public VisualFrameworkToolBarItem this[System.Guid key] {
			get {
				this.CheckTimeStamp();
				this.OnAccess();
				object Obj = this.m_diction[key];
				// A missing key returns null unless the root is set to throw on missing members.
				if(Obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				return (VisualFrameworkToolBarItem)Obj;
			}
		}

		/// <summary>
		/// Supportive version of the index operator accessor for this collection. The accessor will use the index of the collection to lookup the
		/// VisualFrameworkToolBarItem object. The index is normally the index of the container that keeps track of the order of the objects in the collection
		/// rather than the actual index in the underlying implementing collection class.
		/// </summary>
		/// <returns>VisualFrameworkToolBarItem at index in collection. If the collection does not contain an object at that index null will be returned.</returns>
		public VisualFrameworkToolBarItem this[int Index] {
			get {
				int Ind = -1;
				VisualFrameworkToolBarItem visualframeworkitemtype = null;

				// Empty enumerator
				if(this.m_orderlist == null) {
					// Locate 
					VisualFrameworkToolBarItemsEnumerator oEnum = GetEnumerator();
					while(oEnum.MoveNext()) {
						Ind++;
						visualframeworkitemtype = oEnum.Current;
						if (Ind == Index)
							return visualframeworkitemtype;
					}
				} else {
					// Build or redo build complete index
					if (Index >= this.m_orderlist.Count) {
						foreach(DictionaryEntry entry in this.m_diction)  {
							DataObjectBase tmp = (DataObjectBase)entry.Value;
							Guid tmpid = tmp.Identification();
							if(!this.m_orderlist.ContainsValue(tmpid))
								this.m_orderlist.Add(this.m_orderlist.Count, tmp.Identification());
						}
					}
					if(Index < this.m_orderlist.Count) {
						Guid id = this.m_orderlist[Index];
						return this[id];
					}		
				}
				return null;
			}
		}
		/// <summary>
		/// Return an VisualFrameworkToolBarItemsEnumerator for this collection type. You must access the returned value because the Current property
		/// will return an icollectionitem that is not of the correct type. Hidden member method - needed to implement a type-safe enumerator
		/// </summary>
		/// <returns>Type safe enumerator</returns>
		public VisualFrameworkToolBarItems.VisualFrameworkToolBarItemsEnumerator GetEnumerator() {
			this.CheckTimeStamp();
			this.OnAccess();
			return new VisualFrameworkToolBarItems.VisualFrameworkToolBarItemsEnumerator(base.GetEnumerator()); 
		}
		
		/// <summary>
		/// Lookup the deleted objects of a DataCollectionBase. Only works if the collection was instantiated through the Root.Factory mechanism.
		/// </summary>
		/// <returns>Normal or Live collection of objects that have been deleted from the database. The composition of the collection depends on the object</returns>
		public VisualFrameworkToolBarItems RummageTrashcan() {
			// Builds a separate read-only collection of deleted items that shares this
			// collection's where clause.
			CheckTimeStamp();
			this.OnAccess();
			VisualFrameworkToolBarItems NewColl = new VisualFrameworkToolBarItems(null, true);
			NewColl.m_isTrash = true;
			NewColl.Root(Root());
			NewColl.m_WhereClause = m_WhereClause;
			foreach(object DE in this.m_trashcan) { 
				VisualFrameworkToolBarItem Obj = (VisualFrameworkToolBarItem)((DictionaryEntry)DE).Value;
				if(Obj != null)
					NewColl.m_diction.Add(Obj.Identification(), Obj);
			}
			// Asks the database only when nothing is cached, and writes the rows found back into
			// m_trashcan so the next call uses the cache; a load failure is logged and the call
			// returns null.
			if(NewColl.Count == 0) {
				try {
					NewColl.Refresh(true);
					foreach(DataObjectBase Obj in NewColl) {
						m_trashcan[Obj.Identification()] = Obj;
					}
				} catch (Exception ex) {
					LOG.WriteError(ex);
				}
			}
			// Returns null instead of an empty collection, so callers must check for null.
			if(NewColl.Count == 0)
				return null;
			return NewColl;
		}

		/// <summary>
		/// Return the databasetype for this collection. The databasetype is a string as used in the DataDispatcher and should
		/// have the same name as the base class (as defined in database). This is important because recursive updates are made to 
		/// forign keys based upon the ObjectType. The signficance of the table name in the identifier takes main-focus when doing
		/// updates and inserts. Consider a single identifier in a standard pattern or number of idientifiers if conglomerate key.
		/// Backups of tables are also parby driven by the definition made in the ObjectType, thus making sure to have it right is
		/// important!!!
		/// </summary>
		/// <returns>String name of the object type identification of the objects in the container</returns>
		public override string ObjectType() {
			return "VisualFrameworkToolBarItem"; 
		}
		/// <summary>
		/// Supply the column name of the identification of objects in the database. This is mandatory in order to be able to refresh the object
		/// when required or needed. The method is dependant on the ObjectType()
		/// </summary>
		/// <returns>String name of the object type identification of the objects in the container</returns>
		internal override string IdentificationColumn() {
			return "ID"; 
		}
		/// <summary>
		/// Is this collection of objects SSO - and therefore under control of the SSO listener
		/// </summary>
		internal override bool IsSsoMember() {
			return false; 
		}
		
		/// <summary>
		/// Does objects of this class have more than one parent version - then IDProject is not of much direct use as a mean for grouping
		/// objecs together - the parent ID must be used instead. 
		/// </summary>
		internal override bool MultipleParentType() {
			return true; 
		}
		/// <summary>
		/// Does this collection provider checkout or checkin
		/// </summary>
		internal override bool CheckoutEnabled() {
			return true;
		}

		/// <summary>
		/// Strongly typed accessor to the toolbar owning the collection
		/// </summary>
		internal VisualFrameworkToolBar Parent {
			get {
				return (VisualFrameworkToolBar)this.m_Parent;
			}
		}

		/// <summary>
		/// Create only through parent. This method is considered private and should not be used by outside users. 
		/// Collection with items are read-only if the container collection (master) is read-only. 
		/// </summary>
		/// <param name="dr"></param>
		protected internal override DataObjectBase CreateMember(DataRow dr) {
			// The identification column must hold a Guid string; any other value makes the
			// constructor throw.
			Guid Identification = new Guid(dr[this.IdentificationColumn()].ToString());
			VisualFrameworkToolBarItem visualframeworkitemtype = this.Root().Factory.CreateVisualFrameworkToolBarItem(Identification, this, this.IsReadOnly);
			// Refreshing from the row would overwrite the edits of a checked-out item or replace
			// data already loaded, so it is skipped.
			if(visualframeworkitemtype != null && !visualframeworkitemtype.IsValid && !visualframeworkitemtype.IsCheckedout)
				visualframeworkitemtype.Refresh(dr);
			// A row with no usable StampStatus column leaves the item unchanged, since the error
			// is swallowed; a null item also lands in this catch.
			try {
				EObjectStatus eStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				visualframeworkitemtype.InitStatus(eStatus,false);
				visualframeworkitemtype.PostInitialize(); // Added for post initialize
			} catch(Exception) {
			}
			return visualframeworkitemtype;
		}

		/// <summary>
		/// Method adds a new and unsaved VisualFrameworkToolBarItem to the collection
		/// </summary>
		/// <returns>A new and unsaved VisualFrameworkToolBarItem object</returns>
		public VisualFrameworkToolBarItem Add() {
			// The item exists only in memory until it is saved.
			return this.Add(System.Guid.NewGuid()); // remember this is an unsaved object
		}
		/// <summary>
		/// Method adds a new and unsaved VisualFrameworkToolBarItem to the collection
		/// </summary>
		/// <param name="id">Identification to use for the new object</param>
		/// <returns>A new and unsaved VisualFrameworkToolBarItem object</returns>
		public VisualFrameworkToolBarItem Add(System.Guid id) {
			OnAccess();
			VisualFrameworkToolBarItem Obj = null;

			// Not read only: keep going
			if (!this.IsReadOnly) {
				// Construct - must not do an insert - do not allow readonly mode on objects
				VisualFrameworkToolBarItem o = this.Root().Factory.CreateVisualFrameworkToolBarItem(id, this, this.IsReadOnly);
				// Operation success
				if (o != null) {
					// Marked new and dirty so that a later update inserts it and does not update
					// it.
					o.InitStatus(VisualFrameworkToolBarItem.StatusFlags.IsNew | VisualFrameworkToolBarItem.StatusFlags.IsDirty, true); // is new and dirty at this point
					// Links the item to the toolbar that owns this collection, so the collection
					// needs a parent.
					o.IDVisualFrameworkToolBar = m_Parent.Identification();
					o.PostInitialize(); // added for post initialize method
					AddMemberToCollection(o);
					Obj = o;
				}
			} else {
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return Obj;
		}
		#region local classes
		/// <summary>
		/// VisualFrameworkToolBarItemsEnumerator is only supportive to the collections internal enumerator accessor.
		/// It is an inner class needed to create a type-safe enumerator which ObjectInfo can use.
		/// </summary>
		public class VisualFrameworkToolBarItemsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			/// <summary>
			/// Enumeration constructor with collection as parameter
			/// </summary>
			/// <param name="baseEnum">Base collection enumerator</param>
			public VisualFrameworkToolBarItemsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			/// <summary>
			/// Returns a bool value if the collection contains more elements
			/// </summary>
			/// <returns>true; if the collection has more elements otherwise false</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Property we value between an element in the collection.
			/// </summary>
			public VisualFrameworkToolBarItem Current
			{
				get {
					object obj = baseEnumerator.Current;
					return (VisualFrameworkToolBarItem)((DictionaryEntry)obj).Value;
				}
			}
			/// <summary>
			/// Reset enumerator to initial state
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
