using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.MD;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree{
	/// <summary>
	/// Typed collection of ModelDocumentationExcelStep members, keyed by Identification in
	/// m_diction.
	/// </summary>
	public class ModelDocumentationExcelSteps	: DataCollectionBase
	{

		protected internal ModelDocumentationExcelSteps(DataObjectBase Parent,bool ReadOnly)	: base(Parent,ReadOnly){ }
		/// <summary>
		/// Gets ModelDocumentationExcelStep by it's key. The key is the <see cref="DataObjectBase.Identification"/> property on <see cref="ModelDocumentationExcelStep"/>.
		/// </summary> 
		public ModelDocumentationExcelStep this[System.Guid key]
		{
			get
			{
				// Checked before every lookup so a stale collection is detected before m_diction
				// is read.
				CheckTimeStamp();
				OnAccess();
				object obj=m_diction[key];
				// A missing key returns null unless the root is set to throw, so callers must
				// handle both behaviours.
				if((obj==null)&&(this.Root().IndexerThrowsException)){
        			throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
				return (ModelDocumentationExcelStep)obj;
			}
		}
		/// <summary>
		/// Gets ModelDocumentationExcelStep by Index from <see cref="ModelDocumentationExcelSteps"/> collection
		/// </summary> 
		public ModelDocumentationExcelStep this[int Index]
		{ // [int Index] This Index is NOT an Index for collection 
			get
			{
				// Starts at -1 so the first member counts as position 0.
				int i=-1;
				ModelDocumentationExcelStep current=null;
				// Without an order list the position follows enumeration order of m_diction, which
				// is not a stored ordering.
				if(m_orderlist==null)
				{
					ModelDocumentationExcelStepsEnumerator enu =GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						current=enu.Current;
						if(i==Index) return current;
					}
				}
				else
				{
					// Members present in m_diction but absent from the order list are appended at
					// the end, so a position past the known count can still resolve. For example,
					// with 3 ordered entries and 2 unlisted members, index 4 becomes valid after
					// this step.
					if (Index>=m_orderlist.Count)
					{
						foreach(System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase member=(DataObjectBase)entry.Value;
							System.Guid memberId=member.Identification();
							if(!m_orderlist.ContainsValue(memberId))
								m_orderlist.Add(m_orderlist.Count,member.Identification());
						}
					}
					// An index still out of range after the append falls through and returns null
					// rather than throwing.
					if(Index<m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						// Goes through the Guid indexer, so a listed id no longer in m_diction can
						// throw when IndexerThrowsException is set.
						return this[id];
					}					
				}
				return null;
			}
		}
		/// <summary>
		/// Gets <see cref="ModelDocumentationExcelSteps"/> enumerator
		/// </summary>
		public ModelDocumentationExcelStepsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelDocumentationExcelStepsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Rummages the trashcan and places lost and found deleted objects in a new poolobject.
		/// </summary>
		/// <returns><see cref="ModelDocumentationExcelSteps"/>.</returns>
		public ModelDocumentationExcelSteps RummageTrashcan(){
			CheckTimeStamp();
			OnAccess();
			// The pool is read-only and has no parent, so Add on it throws
			// CollectionIsReadOnlyException.
			ModelDocumentationExcelSteps trash=new ModelDocumentationExcelSteps(null,true);
			trash.m_isTrash = true;
			trash.Root(this.Root());
			// Shares the where clause so the refresh below looks for the same set of members.
			trash.m_WhereClause=m_WhereClause;

			ModelDocumentationExcelStep obj;
			foreach(System.Collections.DictionaryEntry entry in m_trashcan){
				obj=(ModelDocumentationExcelStep)entry.Value;
				if(obj!=null){
					// Adding a duplicate id to m_diction would throw, so entries in m_trashcan are
					// expected to have distinct ids.
					trash.m_diction.Add(obj.Identification(),obj);

				}
			}

			// Falls back to a trash refresh only when the in-memory trashcan held nothing usable.
			if(trash.Count==0){ // not found in trashcan, try to hard and find it on disk
				try{
					trash.Refresh(true);
					foreach(DataObjectBase member in trash){
						// Found objects are cached in m_trashcan, so a later call is served from
						// memory.
						m_trashcan[member.Identification()]=member;
					}
				}catch(Exception e){AlnoLix.Tools.Log.LOG.WriteError(e);}
			}
			// Callers get null, never an empty collection.
			if(trash.Count==0) return null;
			else return trash;
		}
		/// <summary>
		/// Gets ModelDocumentationExcelStep by it's name<see cref="ModelDocumentationExcelStep.Name"/>. 
		/// </summary> 
		public ModelDocumentationExcelStep this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelDocumentationExcelStep obj=Name(memberName);
				// Same contract as the Guid indexer: null, or an exception when the root is set to
				// throw.
				if(obj==null)
				if(this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				return obj;
			}
		}
		/// <summary>
		/// Tests if name has a object.
		/// </summary>
		/// <param name="name">The name to test against</param>
		/// <returns>bool. True if name is found else false</returns>
		public bool ContainsName(string name){
			if(Name(name)==null) return false;
			else return true;
		}
		/// <summary>
		/// Linear, case-insensitive match via ToUpper; the first match wins if names repeat. A null
		/// name never matches.
		/// </summary>
		private ModelDocumentationExcelStep Name(string membername)
		{
			if(membername==null)return null;
			ModelDocumentationExcelStep obj=null;
			ModelDocumentationExcelStepsEnumerator enu =GetEnumerator();
			while(enu.MoveNext())
			{
				obj=enu.Current;
				if(obj!=null)
				if(obj.Name!=null) if(obj.Name.ToUpper().Equals(membername.ToUpper())){
				    return obj;
				}
			}
			return null;
		}

		/// <summary>
		/// Returns ModelDocumentationExcelStep ObjectType
		/// </summary>
		public override string ObjectType()
		{
			return ModelDocumentationExcelStep.OBJECT_TYPE;
		}
		//------------------------------
		internal override string IdentificationColumn(){return ModelDocumentationExcelStep.MEMBER_ID;}
		internal override bool IsSsoMember(){return ModelDocumentationExcelStep.OBJECTGROUP_SSO;}
		internal override bool MultipleParentType(){return true;}
		internal override bool CheckoutEnabled(){return true;}
		//------------------------------
		internal ModelDocumentationExcel Parent{
			get{return (ModelDocumentationExcel)m_Parent;}
		}
		//------------------------------------------------

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{

		// The id column is parsed from its string form; a value that is not a Guid makes the
		// constructor throw.
		System.Guid id=new System.Guid(dr[IdentificationColumn()].ToString());

		ModelDocumentationExcelStep retObj= Root().Factory.CreateModelDocumentationExcelStep(id,this,IsReadOnly);

		// Objects already valid or checked out keep their in-memory state instead of being
		// overwritten by the row.
		if(retObj!=null)
			if((!retObj.IsValid)&&(!retObj.IsCheckedout))
				retObj.Refresh(dr);
		// A missing or non-numeric StampStatus column is swallowed, leaving the status
		// uninitialised and PostInitialize not called.
		try
		{
		EObjectStatus status=(EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
		// Runs outside the null check, so a null retObj ends up in the swallowed exception path.
		retObj.InitStatus(status,false);
		retObj.PostInitialize();
		}
		catch(Exception){}

		return retObj;
		}
		/// <summary>
		/// Adds a new empty ModelDocumentationExcelStep to the collection
		/// </summary>
		/// <returns><see cref="ModelDocumentationExcelStep"/></returns>
		public ModelDocumentationExcelStep Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Adds a new empty ModelDocumentationExcelStep to the collection with a specific id
		/// </summary>
		/// <param name="id">The id of the new object. Normally you let the datalayer generate a new id with GUID.NEW, but in case you must give it</param>
		/// <returns><see cref="ModelDocumentationExcelStep"/></returns>
		public ModelDocumentationExcelStep Add(Guid id)
		{	
			//check if the poolobject is a childcollection as this object cannot be added to a poolObject
			OnAccess();
			ModelDocumentationExcelStep obj =null;
			// Only writable collections accept new members; read-only ones, such as trash pools,
			// throw.
			if(!this.IsReadOnly)
			{
				ModelDocumentationExcelStep retObj= Root().Factory.CreateModelDocumentationExcelStep(id,this,IsReadOnly);
			
			if(retObj!=null)
			{
				 // The NEW status comes first, so the parent link set afterwards is part of the
				 // pending insert.
				 retObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
				//always link to the parent object
				 retObj.IDModelDocumentationExcel=this.m_Parent.Identification();
				 
				retObj.PostInitialize();
				// Returns null when the factory returns null, even for a writable collection.
				AddMemberToCollection(retObj);
				obj=retObj;
			}
			}
			else 
				throw new CollectionIsReadOnlyException(this.ObjectType());
			

			return obj;
			
			
		}
		
		
	/// <summary> 
	/// ModelDocumentationExcelStep enumerator 	/// </summary>
		public class ModelDocumentationExcelStepsEnumerator 		{
			private System.Collections.IEnumerator baseEnumerator;
			/// <summary>constructor </summary>
			public ModelDocumentationExcelStepsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator=baseEnum; 
			}
			/// <summary>
			/// Advances the enumerator to the next element of the collection.</summary>

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>current object</summary>
			public ModelDocumentationExcelStep Current
			{
				get
				{
				object obj=baseEnumerator.Current;				
				// Base entries are DictionaryEntry pairs; only the value is exposed.
				return (ModelDocumentationExcelStep)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			/// <summary>reset enumerator</summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

	}
}
