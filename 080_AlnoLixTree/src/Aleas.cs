using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree {
	/// <summary>
	/// The class provides type Aleas to the runtime. It should not be modified.
	/// <para>
	/// Aleas is a collection class that allows retrieval of items of type <see cref="AlnoLix.Tree.Alea" />
	/// all together to a defined extent. Depending on the consumer's need one can retrieve model objects.
	///</para>
	/// </summary>



	public class Aleas : DataCollectionBase {

		/// <summary>
		/// Creates the collection for the given parent; with ReadOnly set, Add throws instead of
		/// creating members.
		/// </summary>
		protected internal Aleas(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){
		}

		public Alea this[Guid key]{
			get{
				// The timestamp check and access hook run before the lookup so the dictionary
				// reflects the current state of the store.
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				// A missing key yields null unless the root is configured to throw, so callers
				// must handle both outcomes.
				if(obj == null && this.Root().IndexerThrowsException){
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return ((Alea)obj);
			}
		}

		public Alea this[int Index]{
			get{
				// Starts at -1 so that the first member moved to gets position 0.
				int i = -1;
				Alea obj = null;
				// Without an order list the position follows enumeration order, which costs a walk
				// of up to Index members per call.
				if(m_orderlist == null){
					AleasEnumerator iter = GetEnumerator();
					while(iter.MoveNext()){
						i++;
						obj = iter.Current;
						if(i == Index){
							return obj;
						}
					}
				}else{
					// Members not yet in the order list are appended at the end, so this getter
					// changes m_orderlist. For example, with 1 ordered id, 4 members and Index 2,
					// the three missing ids take positions 1 to 3, and position 2 is returned.
					if(Index >= m_orderlist.Count){//in DEFAULT ORDER but not ordered yet
						DataObjectBase Obj;
						Guid guidObj;
						foreach(DictionaryEntry entry in m_diction){
							Obj = (DataObjectBase) entry.Value;
							guidObj = Obj.Identification();
							// The containment check keeps an id from being listed twice when this
							// fill runs again.
							if(!m_orderlist.ContainsValue(guidObj))
								m_orderlist.Add(m_orderlist.Count, Obj.Identification() );
						}
					}
					// An index still beyond the filled list falls through and returns null rather
					// than throwing.
					if(Index < m_orderlist.Count){
						Guid IdForKey = m_orderlist[Index];
						// This goes through the key indexer, so a listed id whose member is gone
						// may throw when the root is configured to throw.
						return this[IdForKey];
					}
				}
				return null;
			}
		}

		/// <summary>
		/// GetEnumerator allows to enumerate all instances of type Alea of this collection.
		/// </summary>
		// <example>
		/// AleasEnumerator enumerator = AleasInstance.GetEnumerator();
		/// while (enumerator.MoveNext())
		/// {
		///		Alea obj = enumerator.Current
		///		Console.WriteLine(obj.ToString());
		/// }
		/// </example>
		/// <returns>AleasEnumerator. An enumerator that can be used to iterate through all Aleas.</returns>
		public AleasEnumerator GetEnumerator() {
			CheckTimeStamp();
			OnAccess();
			// The check runs before the enumerator is built, because the base enumerator reads the
			// dictionary as it is at that moment.
			return new AleasEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Returns the trashed members as a separate read-only collection, or null when none exist,
		/// never an empty collection.
		/// </summary>
		public Aleas RummageTrashcan()
		{
		 	CheckTimeStamp();
		 	OnAccess();
		 	// The trash view has no parent and is read-only, so Add on it always throws.
		 	Aleas tempTrashedMembers = new Aleas(null, true);
		 	tempTrashedMembers.m_isTrash = true;
		 	// The trash view shares this collection's root and where clause, so a refresh reads
		 	// the same scope.
		 	tempTrashedMembers.Root(this.Root());
		 	tempTrashedMembers.m_WhereClause = m_WhereClause;
		 	Alea obj;
		 	foreach(object dictEntry in m_trashcan){
		 		obj = (Alea)((DictionaryEntry)dictEntry).Value;
		 		if (obj != null)
		 		{
		 			// Cached trash entries are used first, and null values are skipped.
		 			tempTrashedMembers.m_diction.Add(obj.Identification(),obj);
		 		}
		 	}
		 	// The store is only queried when the cache held nothing. The loaded members are
		 	// written back into m_trashcan, so the next call is served from memory.
		 	if (tempTrashedMembers.Count == 0)
		 	{
		 		try
		 		{
		 			tempTrashedMembers.Refresh(true);
		 			foreach (DataObjectBase tempobj in tempTrashedMembers)
		 			{
		 				m_trashcan[tempobj.Identification()] = tempobj;
		 			}
		 		}
		 		catch (Exception exc)
		 		{
		 			LOG.WriteError(exc);
		 			
		 		}
		 	}
		 	if (tempTrashedMembers.Count == 0)
		 	{
		 		return null;
		 	}
		 	return tempTrashedMembers;
		}




		/// <summary>
		/// Looks a member up by name through a linear scan. A null name, or no match, gives null
		/// unless the root is configured to throw.
		/// </summary>
		public Alea this[string memberName]{
			get{
				CheckTimeStamp();
				OnAccess();
				//Returns the member of this collection according to the name index, to work case insensitive
				Alea obj = Name(memberName);
				if(obj == null && this.Root().IndexerThrowsException){
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return (obj);
			}
		}

		/// <summary>
		/// Returns whether a datamember exists in this collection by the indexer on datamember's name
		/// </summary>
		public bool ContainsName(string name){
			//Returns whether a name exists in this collection by the indexer on datamember's name
			return !(this.Name(name) == null);
		}

		/// <summary>
		/// Returns name of a runtime object member, case insensitive 
		/// </summary>
		/// <param name="membername">Case insensitive member name</param>
		/// <returns>Instance of type Alea</returns>
		private Alea Name(string membername){
			// A null name is answered before enumeration, so it also skips the timestamp check
			// done by GetEnumerator.
			if(membername == null){
				return null;
			}
			Alea obj = null;
			AleasEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext()) {
				obj = enumerator.Current;
				if (obj != null) {
					if (obj.Name != null){
						if(obj.Name.ToUpper().Equals(membername.ToUpper())){
							return obj;
						}
					}
				}
			}
			return null;
		}


		/// <summary>ObjectType returns always the string "Alea" in Aleas</summary>
		/// <returns>String value "Alea"</returns>
		/// <remarks>The convention is to use
		/// this information for management of the objectreferences to be added to the underlying database.</remarks>
		public override string ObjectType(){
				return "Alea";
		}

		/// <summary>Abstract classmethod not required in collection class but must still be added because of inheritance.</summary>
		/// <returns>String value of ID construct</returns>
		/// <remarks>By virtue of its information it is used by DWCore to support creation and compilation of read SQL commands.</remarks>
		internal override string IdentificationColumn(){
			return "ID";
		}

		/// <summary>
		/// Abstract classmethod not required in collection class but must still be added because of inheritance. It tells whether the current collection
		/// is a SSO Single Sign On member. This is only possible if the current collection is highest subtype..
		/// </summary>
		/// <returns>Always returns false here.</returns>
		internal override bool IsSsoMember() {
			return false;
		}

		/// <summary>
		/// Abstract classmethod not required in collection class but must still be added because of inheritance. It tells whether the current collection
		/// is allowed to participate in more than one parent.
		/// </summary>
		/// <returns>Always returns true here.</returns>
		internal override bool MultipleParentType() {
			return true;
		}

		/// <summary>
		/// Abstract classmethod to be overridden.
		/// This method tells whether the current data object is versioned in the data store.
		/// </summary>
		/// <returns>Always returns true here.</returns>
		internal override bool CheckoutEnabled() {
			return true;
		}

		/// <summary>
		/// This is a method which reveals the parent type of the collection. In case the collection is in root set then it returns null.
		/// </summary>
		internal Project Parent {
			get {
				return ((Project) m_Parent);
			}
		}

		/// <summary>
		/// This is a protected helper method to do exactly the same as the public Add method, plus it receives as parameter
		/// the Guid which has already been generated, so basically this is an internal add mechanism which ignores the opportunity to 
		/// define whether the identification shall be created automatically.
		/// </summary>
		/// <param name="dr">This datarow represents all properties of an Alea, among them its ID</param>
		/// <returns>Always an instance of Alea</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr) {

			// The ID column is read as text and parsed, so a missing or malformed value throws
			// here, before any member exists.
			Guid Id = new Guid(dr[IdentificationColumn()].ToString());
			Alea tempAlea = this.Root().Factory.CreateAlea(Id, this, IsReadOnly);
			// Data from the row is applied only to a member that is not yet valid and not checked
			// out. An object the factory already holds keeps its in-memory state.
			if ((tempAlea != null) && (!tempAlea.IsValid) && (!tempAlea.IsCheckedout) ){
				tempAlea.Refresh(dr);
			}
			// Any failure in reading or converting StampStatus, or a null member from the factory,
			// is swallowed here. The member is then returned without its status initialised, or
			// null is returned.
			try {
				AlnoLix.ServerAPI.Database.EObjectStatus dataStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				tempAlea.InitStatus(dataStatus, false);
				tempAlea.PostInitialize();
			}
			catch (Exception) {
			}
			return tempAlea;
		}
	
		/// <summary> Method: Add()
		/// Creates an instance of Alea with a newly generated identification and adds it to the instance of Aleas.
		///
		/// The newly created model object is created in memory only but is not yet stored in the data base. To commit
		/// the model instance as data, call its Commit method.
		/// </summary>
		/// <returns>
		/// Alea - the runtime object of the newly created model. This return value should be verified for consistency or error cases.
		/// </returns>
		public Alea Add() {
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// Creates an instance of Alea with the given identification and adds it to this collection.
		/// </summary>
		/// <param name="id">The identification to be used as primary key when creating a runtime object which does not
		/// yet exist in the underlying database</param>
		/// <returns>Always an instance of Alea, resp. the subtype to be added this collection</returns>
		public Alea Add(System.Guid id) {
			// The access hook runs even when the collection is read-only and the call is about to
			// throw.
			OnAccess();
			Alea tempObj = null;
			if (!IsReadOnly) {
				// If the factory returns null, nothing is added and null is returned.
				Alea Obj = this.Root().Factory.CreateAlea(id, this, IsReadOnly);
				if (Obj != null) {
					//initialize data status here:
					Obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The project id is assigned after the status is set to New and before
					// PostInitialize, so initialisation already sees the link to the owner.
					Obj.IDProject = m_Parent.Identification();
					Obj.PostInitialize();
					AddMemberToCollection(Obj);
					tempObj = Obj;
				}

			}
			else {
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return tempObj;
		}

		/// <summary>
		/// This class is a help to process enumerations instances of Alea.
		/// <example>
		/// AleasEnumerator iter = primary.GetEnumerator();
		/// while (iter.MoveNext()) {
		/// 	iter.Current.GetType().ToString() ;
		/// }
		/// </example>
		///</summary>
		public class AleasEnumerator {

			private IEnumerator baseEnumerator;

			public AleasEnumerator(IEnumerator baseEnum)
			{
			   baseEnumerator = baseEnum;
			}

			/// <summary>Enters the next topmost entry if existing and returns true (otherwise false)</summary>
			/// <returns>A result based on Ienumerator method runs</returns>
			public bool MoveNext()
			{
			   return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// This is the type specific instance of an IEnumerator Current property.
			/// </summary>
			/// <value>The current enumerated instance from ordered enumeration</value>
			public Alea Current
			{
				get
				{
					object entry = baseEnumerator.Current;
					// Each base entry is a DictionaryEntry, so only its Value is the member; a
					// value of another type throws an InvalidCastException.
					return (Alea)((DictionaryEntry)(entry)).Value;
				}
			}

			/// <summary>
			/// This is the type specific instance of an IEnumerator Reset method.
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}


}
