using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.MD;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree{
	/// <summary>
	/// Typed collection of ModelApplicationView members under a Model, keyed by Identification.
	/// </summary>
	public class ModelApplicationViews	: DataCollectionBase
	{

		protected internal ModelApplicationViews(DataObjectBase Parent,bool ReadOnly)	: base(Parent,ReadOnly){ }
		/// <summary>
		/// Gets ModelApplicationView by it's key. The key is the <see cref="DataObjectBase.Identification"/> property on <see cref="ModelApplicationView"/>.
		/// </summary> 
		public ModelApplicationView this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj=m_diction[key];
				// A missing key returns null unless the root is set to throw.
				if((obj==null)&&(this.Root().IndexerThrowsException)){
        			throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
				return (ModelApplicationView)obj;
			}
		}
		/// <summary>
		/// Gets ModelApplicationView by Index from <see cref="ModelApplicationViews"/> collection
		/// </summary> 
		public ModelApplicationView this[int Index]
		{ // [int Index] This Index is NOT an Index for collection 
			get
			{
				int i=-1;
				ModelApplicationView current=null;
				// With no order list, position follows enumeration order of m_diction.
				if(m_orderlist==null)
				{
					ModelApplicationViewsEnumerator enu =GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						current=enu.Current;
						if(i==Index) return current;
					}
				}
				else
				{
					// Appends unlisted members to the order list so they can be reached by a
					// position past the known count.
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
					if(Index<m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						// Resolves through the Guid indexer, so the missing-member behaviour
						// follows IndexerThrowsException.
						return this[id];
					}					
				}
				return null;
			}
		}
		/// <summary>
		/// Gets <see cref="ModelApplicationViews"/> enumerator
		/// </summary>
		public ModelApplicationViewsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelApplicationViewsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Rummages the trashcan and places lost and found deleted objects in a new poolobject.
		/// </summary>
		/// <returns><see cref="ModelApplicationViews"/>.</returns>
		public ModelApplicationViews RummageTrashcan(){
			CheckTimeStamp();
			OnAccess();
			// Read-only, parentless pool; Add on it throws.
			ModelApplicationViews trash=new ModelApplicationViews(null,true);
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause=m_WhereClause;

			ModelApplicationView obj;
			foreach(System.Collections.DictionaryEntry entry in m_trashcan){
				obj=(ModelApplicationView)entry.Value;
				if(obj!=null){
					// A duplicate id in the trashcan would make Add throw.
					trash.m_diction.Add(obj.Identification(),obj);

				}
			}

			// Loads from the trash store only when the in-memory trashcan gave nothing.
			if(trash.Count==0){ // not found in trashcan, try to hard and find it on disk
				try{
					trash.Refresh(true);
					foreach(DataObjectBase member in trash){
						// Caches what was found so later calls skip the database.
						m_trashcan[member.Identification()]=member;
					}
				}catch(Exception e){AlnoLix.Tools.Log.LOG.WriteError(e);}
			}
			// An empty result is returned as null.
			if(trash.Count==0) return null;
			else return trash;
		}
		/// <summary>
		/// Gets ModelApplicationView by it's name<see cref="ModelApplicationView.Name"/>. 
		/// </summary> 
		public ModelApplicationView this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelApplicationView obj=Name(memberName);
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
		private ModelApplicationView Name(string membername)
		{
			if(membername==null)return null;
			ModelApplicationView obj=null;
			ModelApplicationViewsEnumerator enu =GetEnumerator();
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
		/// Returns ModelApplicationView ObjectType
		/// </summary>
		public override string ObjectType()
		{
			return ModelApplicationView.OBJECT_TYPE;
		}
		//------------------------------
		internal override string IdentificationColumn(){return ModelApplicationView.MEMBER_ID;}
		internal override bool IsSsoMember(){return ModelApplicationView.OBJECTGROUP_SSO;}
		internal override bool MultipleParentType(){return true;}
		internal override bool CheckoutEnabled(){return true;}
		//------------------------------
		internal Model Parent{
			get{return (Model)m_Parent;}
		}
		//------------------------------------------------

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{

		// Throws if the id column does not parse as a Guid.
		System.Guid id=new System.Guid(dr[IdentificationColumn()].ToString());

		ModelApplicationView retObj= Root().Factory.CreateModelApplicationView(id,this,IsReadOnly);

		// Valid or checked-out objects are not overwritten by the row.
		if(retObj!=null)
			if((!retObj.IsValid)&&(!retObj.IsCheckedout))
				retObj.Refresh(dr);
		try
		{
		// Failures here, including a missing StampStatus, are swallowed and skip PostInitialize.
		EObjectStatus status=(EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
		retObj.InitStatus(status,false);
		retObj.PostInitialize();
		}
		catch(Exception){}

		return retObj;
		}
		/// <summary>
		/// Adds a new empty ModelApplicationView to the collection
		/// </summary>
		/// <returns><see cref="ModelApplicationView"/></returns>
		public ModelApplicationView Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Adds a new empty ModelApplicationView to the collection with a specific id
		/// </summary>
		/// <param name="id">The id of the new object. Normally you let the datalayer generate a new id with GUID.NEW, but in case you must give it</param>
		/// <returns><see cref="ModelApplicationView"/></returns>
		public ModelApplicationView Add(Guid id)
		{	
			//check if the poolobject is a childcollection as this object cannot be added to a poolObject
			OnAccess();
			ModelApplicationView obj =null;
			if(!this.IsReadOnly)
			{
				ModelApplicationView retObj= Root().Factory.CreateModelApplicationView(id,this,IsReadOnly);
			
			if(retObj!=null)
			{
				 // Marked NEW before the parent link is set, so the link is saved with the insert.
				 retObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
				//always link to the parent object
				 retObj.IDModel=this.m_Parent.Identification();
				 
				retObj.PostInitialize();
				// Only reached for a non-null factory result; otherwise null is returned.
				AddMemberToCollection(retObj);
				obj=retObj;
			}
			}
			else 
				throw new CollectionIsReadOnlyException(this.ObjectType());
			

			return obj;
			
			
		}
		
		
	/// <summary> 
	/// ModelApplicationView enumerator 	/// </summary>
		public class ModelApplicationViewsEnumerator 		{
			private System.Collections.IEnumerator baseEnumerator;
			/// <summary>constructor </summary>
			public ModelApplicationViewsEnumerator(System.Collections.IEnumerator baseEnum)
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
			public ModelApplicationView Current
			{
				get
				{
				object obj=baseEnumerator.Current;				
				return (ModelApplicationView)((System.Collections.DictionaryEntry)obj).Value;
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
