/*
 * Typed collection of ModelDimensionType objects built on DataCollectionBase and keyed by Guid.
 * Members come from database rows through CreateMember or are created by Add, both through the
 * root's factory. Every public lookup, whether by Guid, position, name or enum value, and
 * GetEnumerator, first run the base class's CheckTimeStamp and OnAccess. The enum indexer maps a
 * fixed enum value to its Guid and reuses the Guid lookup. RummageTrashcan assembles a separate
 * read-only, parentless collection of trashed members, taken from the m_trashcan cache or loaded
 * when that cache is empty.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools;
	
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.ObjectRepresentation;
	using AlnoLix.ServerAPI.XMLQueries;
	using AlnoLix.ServerAPI.Database;



public class ModelDimensionTypes : AlnoLix.Tree.DataCollectionBase
{

	protected internal ModelDimensionTypes(DataObjectBase Parent,bool ReadOnly)
		: base(Parent,ReadOnly)
	{
	}

	public ModelDimensionType this[Guid key]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			object obj = m_diction[key];
			// A missing key yields null; the root's IndexerThrowsException setting turns that into
			// an exception or lets null through.
			if (obj==null) {
				if (this.Root().IndexerThrowsException) {
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
			}
			return (ModelDimensionType) obj;
		}
	}

	public ModelDimensionType this[int Index]
	{
		get
		{
			int iter = -1;
			ModelDimensionType obj=null;
        
			// With no order list, position simply follows the dictionary's enumeration order; a
			// position past the end returns null.
			if (this.m_orderlist==null) {
				AlnoLix.Tree.ModelDimensionTypes.ModelDimensionTypesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
						iter = iter + 1;
						obj = enumerator.Current;
						if (iter == Index) {
							return obj;
						}
				}
			} else {
				// Members missing from the order list are appended under the next free position
				// only when the request lies past its end. Example: list keys 0 to 3 and a fifth
				// unlisted member; Index 4 appends it at key 4 and returns it.
				if (Index>=m_orderlist.Count) {
					foreach (System.Collections.DictionaryEntry entry in m_diction)
					{
						DataObjectBase member =(DataObjectBase) entry.Value;
						Guid id = member.Identification();
						if (!(m_orderlist.ContainsValue(id))) {
							m_orderlist.Add(m_orderlist.Count, member.Identification());
						}
					}
				}
				if (Index<m_orderlist.Count)
				{
					Guid rootId = m_orderlist[Index];
					return this[rootId];
				}
			}
			return null;
		}
	}

	public ModelDimensionTypesEnumerator GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new ModelDimensionTypesEnumerator(base.GetEnumerator());
	}

	public ModelDimensionTypes RummageTrashcan()
	{
	  CheckTimeStamp();
	  OnAccess();
	  // A parentless, read-only collection flagged as trash, sharing this root and where clause;
	  // Add on it throws.
	  ModelDimensionTypes TrashCollection = new ModelDimensionTypes(null, true);
	  TrashCollection.m_isTrash = true;
	  TrashCollection.Root(this.Root());
	  TrashCollection.m_WhereClause = m_WhereClause;

	  foreach (object obj in m_trashcan) {
		ModelDimensionType member = (ModelDimensionType) ((System.Collections.DictionaryEntry) obj).Value;
		if (member!=null) {
		TrashCollection.m_diction.Add(member.Identification(), member);
		}
	  }
	  // An empty cache triggers a Refresh, and each member loaded is written back into m_trashcan
	  // by identification so later calls reuse it.
	  if (TrashCollection.Count==0) {
		 try {
		     TrashCollection.Refresh(true);
		     foreach (AlnoLix.Tree.DataObjectBase obj in TrashCollection) {
				 m_trashcan[obj.Identification()] = obj;
			 }
        } catch (System.Exception ex) {
        	// Errors are logged rather than thrown; the emptiness check below then returns null.
        	AlnoLix.Tools.Log.LOG.WriteError(ex);
        }
	  }
	  if (TrashCollection.Count==0) {
		return null;
	  } else {
		return TrashCollection;
	  }
	}

	public ModelDimensionType this[string memberName]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			ModelDimensionType obj; 
			obj = Name(memberName);
			if (obj==null) {
				if (this.Root().IndexerThrowsException) {
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
			}
			return obj;
		}
	}
	
	public bool ContainsName(string name)
	{
		// Uses Name directly, so it answers false rather than throwing.
		return (!(Name(name) == null));
	}

	private ModelDimensionType Name(string membername) {
		if (membername==null) {
			return null;
		}
		ModelDimensionType member = null;
		ModelDimensionTypesEnumerator enumerator = GetEnumerator();
		while (enumerator.MoveNext())
		{
			member = enumerator.Current;
			if (member!=null) {
				if (member.Name!=null) {
					// Case-insensitive comparison by upper-casing both names; the first hit in
					// enumeration order is returned, and unnamed members are skipped.
					if (member.Name.ToUpper().Equals(membername.ToUpper())) {
						return member;
					}
				}
			}
		}
	  return null;
	}


	
	public ModelDimensionType this[EModelDimensionType enumKey]
	{
		get
		{
		  // The Guid comes from ModelDimensionType.GetEnumID, so this lookup follows the Guid
		  // indexer's throw-or-null rule.
		  Guid id = ModelDimensionType.GetEnumID(enumKey);
		  return this[id];
		}
	}
	
	public override string ObjectType()
	{
		// Also used as the type name in the not-found and read-only exceptions.
		return "ModelDimensionType";
	}
					
	internal override string IdentificationColumn()
	{
		return "ID";
	} 

	internal override bool IsSsoMember()
	{
		return false;
	}
	
	internal override bool MultipleParentType()
	{
		return true;
	}
	
	internal override bool CheckoutEnabled()
	{
		// Unlike the sibling collections, this one reports checkout as disabled.
		return false;
	}
					
	protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
	{
		// A value in the ID column that does not parse as a Guid makes the constructor throw
		// before the factory is called.
		Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
		ModelDimensionType member = this.Root().Factory.CreateModelDimensionType(id,this,IsReadOnly);
		if (member!=null) {
			// Row data is applied only when the member is neither valid nor checked out.
			if (!(member.IsValid || member.IsCheckedout)) {
				member.Refresh(dr);
			}
			try {
				// No StampStatus column is read here; every loaded member starts with the enum's
				// default value.
				EObjectStatus currentStamp = default(EObjectStatus);
				member.InitStatus(currentStamp,false);
				member.PostInitialize();
			} catch (System.Exception) {
			  // A failure in InitStatus or PostInitialize is swallowed, and the member is still
			  // returned.
			  return member;
			}
		}
		return member;
	}
		
	public ModelDimensionType Add()
	{
		Guid nextId = System.Guid.NewGuid();
		return Add(nextId);
	}

	public ModelDimensionType Add(Guid id)
	{
	   OnAccess();
	   ModelDimensionType retobj = null;
	   // Read-only collections throw; if the factory returns null, nothing is added and null comes
	   // back.
	   if (!IsReadOnly) {
	   	   ModelDimensionType newObject = this.Root().Factory.CreateModelDimensionType(id,this,IsReadOnly);
		   if (newObject!=null) {
		   	newObject.InitStatus(EObjectStatus.New, true);
		   	// This collection sets no parent ID; the new member is initialised as New,
		   	// post-initialised, then added.
		   	newObject.PostInitialize();
		   	this.AddMemberToCollection(newObject);
		   	retobj = newObject;
		   }
	   } else {
		 throw new CollectionIsReadOnlyException(ObjectType());
	   }
	   return retobj;
	} 
	
	public class ModelDimensionTypesEnumerator
	{
		private System.Collections.IEnumerator baseEnumerator;

		public ModelDimensionTypesEnumerator(System.Collections.IEnumerator baseEnum)
		{
			baseEnumerator = baseEnum;
		}
		
		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();
		}
		
		public ModelDimensionType Current
		{
			get
			{
				object obj = baseEnumerator.Current;
				// Each dictionary entry's Value is cast to the member type; reading before
				// MoveNext fails in the underlying enumerator.
				return (ModelDimensionType) ((System.Collections.DictionaryEntry)obj).Value;
			}
		}
		
		public void Reset()
		{
			baseEnumerator.Reset();
		}
	}
}



}
