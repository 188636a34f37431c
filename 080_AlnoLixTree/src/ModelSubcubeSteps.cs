/*
 * Holds the ModelSubcubeStep objects belonging to a ModelSubcube, keyed by Guid in m_diction, with
 * positional access through an optional m_orderlist. Members come from database rows through
 * CreateMember, or are made by Add through the root factory, marked new and linked to the parent
 * subcube. Deleted members can be reached through RummageTrashcan, which uses the local trashcan
 * first and the database second. Most accessors call CheckTimeStamp and OnAccess before they touch
 * shared state.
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
/// collection of ModelSubcubeStep
///
public class ModelSubcubeSteps : DataCollectionBase
{
	///
	/// list of members
	///
	/// public objects cannot be created directly, you have to use the Add method.

	protected internal ModelSubcubeSteps( DataObjectBase Parent, bool ReadOnly )
		:  base( Parent, ReadOnly )
	{
	}

	public ModelSubcubeStep this[System.Guid key] 
	{
		get {
			CheckTimeStamp();
			OnAccess();
			object obj = m_diction[key];
			// A missing key gives null, or throws when the root's IndexerThrowsException is set.
			if (obj == null)
				if (Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException ( ObjectType(), key );
			return (ModelSubcubeStep) obj;
		}
	}

	public ModelSubcubeStep this[int Index] 
	{
		get {
			int idx = -1;
			// With no order list, members are counted in enumeration order, so Index 0 is the
			// first yielded. Out-of-range values return null.
			if (m_orderlist == null) {
				foreach (ModelSubcubeStep o in this) {
					idx++;
					if (idx == Index)
						return o;
				}
			} else {
				// Dictionary members missing from the order list are appended first, so members
				// added since the list was built get the next positions.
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
					// Resolving through the Guid indexer applies that indexer's checks and
					// null-or-throw rule.
					System.Guid key = m_orderlist[Index];
					// relies on m_orderlist value
					// if it is accessed referes it to m_diction
					return this[key];
				}
					
				}
			
			return null;
		}
	}


	public ModelSubcubeStepsEnumerator	GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new ModelSubcubeStepsEnumerator(  base.GetEnumerator() );
	}


	public ModelSubcubeSteps RummageTrashcan () {
		CheckTimeStamp();
		OnAccess();
		// A parentless, read-only trash collection is built on the same root and where clause, so
		// a Refresh queries the same rows.
		ModelSubcubeSteps objs = new ModelSubcubeSteps( null, true );
		objs.m_isTrash = true;
		objs.Root( Root() );
		objs.m_WhereClause = this.m_WhereClause;
		
		foreach (DictionaryEntry de in m_trashcan ) {
			ModelSubcubeStep item = (ModelSubcubeStep) de.Value;
			if (item != null)
				objs.m_diction.Add(item.Identification(),item);
		}
		// Only when the trashcan has no local items is the database queried, and the loaded items
		// are cached back into this trashcan.
		if (objs.Count == 0) { //does not trasharuser have local objects

			// those objects must be load objects from database

			try{
				objs.Refresh( true );

				// bring new loaded objects to the trashcan
				foreach (DataObjectBase obj in objs )
					   this.m_trashcan[obj.Identification()]= obj;
			}
			catch( System.Exception ex) {
				// Errors are logged, not rethrown, and an empty result becomes null.
				LOG.WriteError(ex);	
			}

		}
		if (objs.Count == 0)
			return null;

		return objs;
	}


	//---------------------------------------------------------------------------
	//
	// 	Abstract methods
	//
	//---------------------------------------------------------------------------

	public override string		ObjectType() 
	{ 
		return "ModelSubcubeStep";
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

	internal	ModelSubcube		Parent 
	{
		get {
			return (ModelSubcube) m_Parent;
		}
	}

	///
	/// Factory method for the <code>DataObject</code>.
	///
	protected internal override DataObjectBase	CreateMember( DataRow dr )
	{
		System.Guid memberID = new System.Guid ( dr [ IdentificationColumn()].ToString() );
		ModelSubcubeStep obj = Root().Factory.CreateModelSubcubeStep ( memberID, this, this.IsReadOnly );
		// Already valid or checked-out instances are not overwritten from the row.
		if( obj != null && !obj.IsValid && !obj.IsCheckedout)
			obj.Refresh( dr );
		// Failures while reading StampStatus or initializing are swallowed, and the object is
		// returned as is.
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
	/// <returns> The newly created <code>ModelSubcubeStep</code> </returns>
	public ModelSubcubeStep	Add( )
	{
		return Add( System.Guid.NewGuid() );
	}

	public ModelSubcubeStep	Add( System.Guid id )
	{
		OnAccess();
		ModelSubcubeStep addedObject = null;
		if ( !IsReadOnly ) {
			ModelSubcubeStep obj = Root().Factory.CreateModelSubcubeStep( id, this, IsReadOnly );
			if ( obj != null ) {
				// New members get status New and the parent subcube's ID before PostInitialize and
				// insertion.
				obj.InitStatus ( EObjectStatus.New, true );

				obj.IDModelSubcube = this.m_Parent.Identification() ;

				obj.PostInitialize();
				AddMemberToCollection( obj );
				addedObject = obj;
			}
		} else {
			// Adding to a read-only collection throws.
			throw new CollectionIsReadOnlyException( ObjectType() );
		}
		return addedObject;
	}

	public class ModelSubcubeStepsEnumerator
	{		
		private IEnumerator baseEnumerator;
		
		public ModelSubcubeStepsEnumerator( IEnumerator baseEnum )
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext()
		{
			return this.baseEnumerator.MoveNext();
		}

		public ModelSubcubeStep Current 
		{
			get 
			{
				object current = this.baseEnumerator.Current;
				// Each base item is a DictionaryEntry whose Value is the step.
				return (ModelSubcubeStep) ((DictionaryEntry) current).Value;
			}
		}

		public void Reset()
		{
			this.baseEnumerator.Reset();
		}
	}
}
}
