using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree {
	/// <summary>
	/// The class provides type AleaRegisterredRolePermissions to the runtime. It should not be modified.
	/// <para>
	/// AleaRegisterredRolePermissions is a collection class that allows retrieval of items of type <see cref="AlnoLix.Tree.AleaRegisterredRolePermission" />
	/// all together to a defined extent. Depending on the consumer's need one can retrieve registerredmodelrolepermission objects.
	///</para>
	/// </summary>



	public class AleaRegisterredRolePermissions : DataCollectionBase {

		/// <summary>
		/// Creates the collection for the given parent; with ReadOnly set, Add throws instead of
		/// creating members.
		/// </summary>
		protected internal AleaRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){
		}

		public AleaRegisterredRolePermission this[Guid key]{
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
				return ((AleaRegisterredRolePermission)obj);
			}
		}

		public AleaRegisterredRolePermission this[int Index]{
			get{
				// Starts at -1 so that the first member moved to gets position 0.
				int i = -1;
				AleaRegisterredRolePermission obj = null;
				// Without an order list the position follows enumeration order, which costs a walk
				// of up to Index members per call.
				if(m_orderlist == null){
					AleaRegisterredRolePermissionsEnumerator iter = GetEnumerator();
					while(iter.MoveNext()){
						i++;
						obj = iter.Current;
						if(i == Index){
							return obj;
						}
					}
				}else{
					// Members not yet in the order list are appended at the end, so this getter
					// changes m_orderlist. For example, with 2 ordered ids, 4 members and Index 2,
					// the two missing ids take positions 2 and 3, and position 2 is returned.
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
		/// GetEnumerator allows to enumerate all instances of type AleaRegisterredRolePermission of this collection.
		/// </summary>
		// <example>
		/// AleaRegisterredRolePermissionsEnumerator enumerator = AleaRegisterredRolePermissionsInstance.GetEnumerator();
		/// while (enumerator.MoveNext())
		/// {
		///		AleaRegisterredRolePermission obj = enumerator.Current
		///		Console.WriteLine(obj.ToString());
		/// }
		/// </example>
		/// <returns>AleaRegisterredRolePermissionsEnumerator. An enumerator that can be used to iterate through all AleaRegisterredRolePermissions.</returns>
		public AleaRegisterredRolePermissionsEnumerator GetEnumerator() {
			CheckTimeStamp();
			OnAccess();
			return new AleaRegisterredRolePermissionsEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Returns the trashed members as a separate read-only collection, or null when none exist,
		/// never an empty collection.
		/// </summary>
		public AleaRegisterredRolePermissions RummageTrashcan()
		{
		 	CheckTimeStamp();
		 	OnAccess();
		 	// The trash view has no parent and is read-only, so Add on it always throws.
		 	AleaRegisterredRolePermissions tempTrashedMembers = new AleaRegisterredRolePermissions(null, true);
		 	tempTrashedMembers.m_isTrash = true;
		 	// The trash view shares this collection's root and where clause, so a refresh reads
		 	// the same scope.
		 	tempTrashedMembers.Root(this.Root());
		 	tempTrashedMembers.m_WhereClause = m_WhereClause;
		 	AleaRegisterredRolePermission obj;
		 	foreach(object dictEntry in m_trashcan){
		 		obj = (AleaRegisterredRolePermission)((DictionaryEntry)dictEntry).Value;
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



		/// <summary>ObjectType returns always the string "RegisterredModelRolePermission" in AleaRegisterredRolePermissions</summary>
		/// <returns>String value "RegisterredModelRolePermission"</returns>
		/// <remarks>This stringvalue is normally the same as the class's name, but not in this case. The convention is to use
		/// this information for management of the objectreferences to be added to the underlying database.</remarks>
		public override string ObjectType(){
				// This name, not the class name, is the object type used for the database
				// references.
				return "RegisterredModelRolePermission";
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
		/// This is a protected helper method to do exactly the same as the public Add method, plus it receives as parameter
		/// the Guid which has already been generated, so basically this is an internal add mechanism which ignores the opportunity to 
		/// define whether the identification shall be created automatically.
		/// </summary>
		/// <param name="dr">This datarow represents all properties of an AleaRegisterredRolePermission, among them its ID</param>
		/// <returns>Always an instance of AleaRegisterredRolePermission</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr) {

			// The ID column is read as text and parsed, so a missing or malformed value throws
			// here, before any member exists.
			Guid Id = new Guid(dr[IdentificationColumn()].ToString());
			AleaRegisterredRolePermission tempAleaRegisterredRolePermission = this.Root().Factory.CreateAleaRegisterredRolePermission(Id, this, IsReadOnly);
			// Data from the row is applied only to a member that is not yet valid and not checked
			// out. An object the factory already holds keeps its in-memory state.
			if ((tempAleaRegisterredRolePermission != null) && (!tempAleaRegisterredRolePermission.IsValid) && (!tempAleaRegisterredRolePermission.IsCheckedout) ){
				tempAleaRegisterredRolePermission.Refresh(dr);
			}
			// Any failure in reading or converting StampStatus, or a null member from the factory,
			// is swallowed here. The member is then returned without its status initialised, or
			// null is returned.
			try {
				AlnoLix.ServerAPI.Database.EObjectStatus dataStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				tempAleaRegisterredRolePermission.InitStatus(dataStatus, false);
				tempAleaRegisterredRolePermission.PostInitialize();
			}
			catch (Exception) {
			}
			return tempAleaRegisterredRolePermission;
		}
	
		/// <summary> Method: Add()
		/// Creates an instance of AleaRegisterredRolePermission with a newly generated identification and adds it to the instance of AleaRegisterredRolePermissions.
		///
		/// The newly created object is created in memory only but is not yet stored in the data base. To commit
		/// the instance as data, call its Commit method.
		/// </summary>
		/// <returns>
		/// AleaRegisterredRolePermission - the runtime object of the newly created member. This return value should be verified for consistency or error cases.
		/// </returns>
		public AleaRegisterredRolePermission Add() {
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// Creates an instance of AleaRegisterredRolePermission with the given identification and adds it to this collection.
		/// </summary>
		/// <param name="id">The identification to be used as primary key when creating a runtime object which does not
		/// yet exist in the underlying database</param>
		/// <returns>Always an instance of AleaRegisterredRolePermission, resp. the subtype to be added this collection</returns>
		public AleaRegisterredRolePermission Add(System.Guid id) {
			// The access hook runs even when the collection is read-only and the call is about to
			// throw.
			OnAccess();
			AleaRegisterredRolePermission tempObj = null;
			if (!IsReadOnly) {
				// If the factory returns null, nothing is added and null is returned.
				AleaRegisterredRolePermission Obj = this.Root().Factory.CreateAleaRegisterredRolePermission(id, this, IsReadOnly);
				if (Obj != null) {
					//initialize data status here:
					Obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The owner link is set only when the parent is an AleaRolePermission. Under
					// any other parent, or none, the new member is added with no owner reference.
					if (m_Parent as AleaRolePermission != null)
					{
						Obj.AleaRolePermission  = ((AleaRolePermission)m_Parent);
					}
					// PostInitialize runs after the optional owner link, so it sees the link when
					// there is one.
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
		/// This class is a help to process enumerations instances of AleaRegisterredRolePermission.
		/// <example>
		/// AleaRegisterredRolePermissionsEnumerator iter = primary.GetEnumerator();
		/// while (iter.MoveNext()) {
		/// 	iter.Current.GetType().ToString() ;
		/// }
		/// </example>
		///</summary>
		public class AleaRegisterredRolePermissionsEnumerator {

			private IEnumerator baseEnumerator;

			public AleaRegisterredRolePermissionsEnumerator(IEnumerator baseEnum)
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
			public AleaRegisterredRolePermission Current
			{
				get
				{
					object entry = baseEnumerator.Current;
					// Each base entry is a DictionaryEntry, so only its Value is the member; a
					// value of another type throws an InvalidCastException.
					return (AleaRegisterredRolePermission)((DictionaryEntry)(entry)).Value;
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
