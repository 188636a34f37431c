/*
 * Holds the ModelStoredProcedureParameter objects of one parent in a typed collection built on
 * DataCollectionBase, with members keyed by Guid in m_diction and positions kept in an optional
 * m_orderlist. Members come from database rows through CreateMember, or from Add, which gets them
 * from the root factory, marks them new and links them to the parent stored procedure. Callers can
 * look members up by Guid, by position or by case-insensitive name, and can reach deleted members
 * through RummageTrashcan. Most public accessors call CheckTimeStamp and OnAccess before they read
 * the shared dictionary.
 */
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Common;

namespace AlnoLix.Tree
{
///
/// collection of ModelStoredProcedureParameter
///
public class ModelStoredProcedureParameters : DataCollectionBase
{
	///
	/// list of members
	///
	/// public objects cannot be created directly, you have to use the Add method.

	protected internal ModelStoredProcedureParameters( DataObjectBase Parent, bool ReadOnly )
		:  base( Parent, ReadOnly )
	{
	}

	public ModelStoredProcedureParameter this[System.Guid key] 
	{
		get {
			CheckTimeStamp();
			OnAccess();
			object obj = m_diction[key];
			// A missing key gives null, unless the root's IndexerThrowsException is set, in which
			// case it throws.
			if (obj == null)
				if (Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException ( ObjectType(), key );
			return (ModelStoredProcedureParameter) obj;
		}
	}

	public ModelStoredProcedureParameter this[int Index] 
	{
		get {
			int idx = -1;
			// With no order list, the position is counted in the order this collection enumerates.
			// For example, Index 2 returns the third member yielded, and a negative or too-large
			// index falls through to null.
			if (m_orderlist == null) {
				foreach (ModelStoredProcedureParameter o in this) {
					idx++;
					if (idx == Index)
						return o;
				}
			} else {
				// Before the lookup, dictionary members not yet in the order list are appended at
				// the next free positions. For example, if the list has 3 entries and the
				// dictionary has 5, the two missing members get positions 3 and 4.
				if (Index >= m_orderlist.Count)
					foreach (DictionaryEntry entry in m_diction) {
						DataObjectBase member = (DataObjectBase) entry.Value;
						System.Guid memberId = member.Identification();
						if (!m_orderlist.ContainsValue(memberId))
						{
							m_orderlist.Add(m_orderlist.Count, member.Identification());
						}
					}

				if (Index < m_orderlist.Count)
				{
					// The lookup goes through the Guid indexer, so its timestamp check, access
					// check and throw setting apply here too.
					System.Guid key = m_orderlist[Index];
					// relies on m_orderlist value
					// if it is accessed referes it to m_diction
					return this[key];
				}
					
				}
			
			return null;
		}
	}


	public ModelStoredProcedureParametersEnumerator	GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new ModelStoredProcedureParametersEnumerator(  base.GetEnumerator() );
	}


	public ModelStoredProcedureParameters RummageTrashcan () {
		CheckTimeStamp();
		OnAccess();
		// The result is a separate read-only collection with no parent, flagged as trash, on the
		// same root and with the same where clause, so a Refresh runs the same query.
		ModelStoredProcedureParameters objs = new ModelStoredProcedureParameters( null, true );
		objs.m_isTrash = true;
		objs.Root( Root() );
		objs.m_WhereClause = this.m_WhereClause;
		
		foreach (DictionaryEntry de in m_trashcan ) {
			ModelStoredProcedureParameter item = (ModelStoredProcedureParameter) de.Value;
			if (item != null)
				objs.m_diction.Add(item.Identification(),item);
		}
		// With no local trashcan entries, the members are loaded from the database and stored in
		// this collection's trashcan, so the next call finds them locally.
		if (objs.Count == 0) { //does not trasharuser have local objects

			// those objects must be load objects from database

			try{
				objs.Refresh( true );

				// bring new loaded objects to the trashcan
				foreach (DataObjectBase obj in objs )
					   this.m_trashcan[obj.Identification()]= obj;
			}
			catch( System.Exception ex) {
				// Load failures are logged and swallowed, which leaves the result empty.
				LOG.WriteError(ex);	
			}

		}
		// Callers get null, never an empty collection.
		if (objs.Count == 0)
			return null;

		return objs;
	}


	public ModelStoredProcedureParameter this[string memberName] 
	{
		get {
			CheckTimeStamp();
			OnAccess();
			ModelStoredProcedureParameter obj = Name( memberName );
			if ( obj == null )
				if (Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException ( ObjectType(), memberName );
			return obj;
		}
	}


	public bool ContainsName (string name) 
	{
		return (Name( name ) != null);
	}

	/// <summary>
	/// Matching ignores case by upper-casing both sides, and the first match wins. A null argument
	/// gives null, and members with a null Name are skipped.
	/// </summary>
	private  ModelStoredProcedureParameter Name( string membername )
	{
		if (membername == null ) return null;
		foreach ( ModelStoredProcedureParameter member in this )
			if ( ( member != null )&&
				 ( member.Name != null )&&
				 (member.Name.ToUpper().Equals(membername.ToUpper())  ))
				 return member;

		return null;
	}

	//---------------------------------------------------------------------------
	//
	// 	Abstract methods
	//
	//---------------------------------------------------------------------------

	public override string		ObjectType() 
	{ 
		return "ModelStoredProcedureParameter";
	}

	internal override string 	IdentificationColumn() 
	{
		return "ID";
	}
	internal override bool	IsSsoMember() 
	{
		return				false;
	}

	internal override bool MultipleParentType() 
	{
		return true;	//collection has different parentclasses
	}

	///
	/// Checkout support is enabled
	///
	internal override bool 	CheckoutEnabled() 
	{ 
		return			true;
	} 

	//------------------------------------------------------------------
	// 	Attributes
	//------------------------------------------------------------------

	internal	ModelStoredProcedure		Parent 
	{
		get {
			return (ModelStoredProcedure) m_Parent;
		}
	}

	///
	/// Factory method for the <code>DataObject</code>.
	///
	protected internal override DataObjectBase	CreateMember( DataRow dr )
	{
		// The factory may hand back an existing instance. It is refreshed from the row only if it
		// is not yet valid and not checked out, so local edits are kept.
		System.Guid memberID = new System.Guid ( dr [ IdentificationColumn()].ToString() );
		ModelStoredProcedureParameter obj = Root().Factory.CreateModelStoredProcedureParameter ( memberID, this, this.IsReadOnly );
		if( obj != null && !obj.IsValid && !obj.IsCheckedout)
			obj.Refresh( dr );
		// Any failure here, such as a StampStatus that won't convert, is swallowed. The status and
		// PostInitialize are then skipped, but the member is still returned.
		try {
			EObjectStatus objStatus = (EObjectStatus) System.Convert.ToInt32( dr[ "StampStatus"] );
			obj.InitStatus ( objStatus, false );
			obj.PostInitialize();
		} catch( System.Exception ) {}
		return obj;
	}

	///
	/// Adds a new DataObject to the collection.
	///
	/// <returns> The newly created <code>ModelStoredProcedureParameter</code> </returns>
	public ModelStoredProcedureParameter	Add( )
	{
		return Add( System.Guid.NewGuid() );
	}

	public ModelStoredProcedureParameter	Add( System.Guid id )
	{
		OnAccess();
		ModelStoredProcedureParameter addedObject = null;
		if ( !IsReadOnly ) {
			ModelStoredProcedureParameter obj = Root().Factory.CreateModelStoredProcedureParameter( id, this, IsReadOnly );
			if ( obj != null ) {
				// The member is marked new and linked to the parent's identification before
				// PostInitialize and before it joins the collection.
				obj.InitStatus ( EObjectStatus.New, true );

				obj.IDModelStoredProcedure = this.m_Parent.Identification() ;

				obj.PostInitialize();
				AddMemberToCollection( obj );
				addedObject = obj;
			}
		} else {
			// A read-only collection throws. A null from the factory makes Add return null.
			throw new CollectionIsReadOnlyException( ObjectType() );
		}
		return addedObject;
	}

	public class ModelStoredProcedureParametersEnumerator
	{		
		private IEnumerator baseEnumerator;
		
		public ModelStoredProcedureParametersEnumerator( IEnumerator baseEnum )
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext()
		{
			return this.baseEnumerator.MoveNext();
		}

		public ModelStoredProcedureParameter Current 
		{
			get 
			{
				object current = this.baseEnumerator.Current;
				// The base enumerator yields DictionaryEntry items, so the member is the entry's
				// Value.
				return (ModelStoredProcedureParameter) ((DictionaryEntry) current).Value;
			}
		}

		public void Reset()
		{
			this.baseEnumerator.Reset();
		}
	}
}
}
