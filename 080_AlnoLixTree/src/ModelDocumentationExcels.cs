/*
 * Typed collection of ModelDocumentationExcel objects built on DataCollectionBase, keyed by Guid
 * and owned by a Model parent. CreateMember turns database rows into members and Add creates new
 * ones, both through the root's factory. Lookups by Guid, position or name, and GetEnumerator,
 * first run the base class's CheckTimeStamp and OnAccess. RummageTrashcan returns a separate
 * read-only, parentless collection of trashed members, built from the m_trashcan cache or, when
 * that cache is empty, loaded and cached for the next call.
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



public class ModelDocumentationExcels : AlnoLix.Tree.DataCollectionBase
{

	protected internal ModelDocumentationExcels(DataObjectBase Parent,bool ReadOnly)
		: base(Parent,ReadOnly)
	{
	}

	public ModelDocumentationExcel this[Guid key]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			object obj = m_diction[key];
			// Null means the key is absent; it is thrown as
			// MemberDoesNotExistOrIsNotAccessibleException only when the root's
			// IndexerThrowsException is set.
			if (obj==null) {
				if (this.Root().IndexerThrowsException) {
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
			}
			return (ModelDocumentationExcel) obj;
		}
	}

	public ModelDocumentationExcel this[int Index]
	{
		get
		{
			int iter = -1;
			ModelDocumentationExcel obj=null;
        
			// Lacking an order list, the index counts through the dictionary's enumeration order,
			// and an out-of-range index gives null.
			if (this.m_orderlist==null) {
				AlnoLix.Tree.ModelDocumentationExcels.ModelDocumentationExcelsEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
						iter = iter + 1;
						obj = enumerator.Current;
						if (iter == Index) {
							return obj;
						}
				}
			} else {
				// Past the end of the order list, each unlisted member is appended at the next
				// free position, keeping positions contiguous. Example: list keys 0 and 1 plus one
				// unlisted member; Index 2 appends it at key 2, and Index 3 still returns null.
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
					// Resolves through the Guid indexer, which repeats the time-stamp check and
					// its null-or-throw rule.
					return this[rootId];
				}
			}
			return null;
		}
	}

	public ModelDocumentationExcelsEnumerator GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new ModelDocumentationExcelsEnumerator(base.GetEnumerator());
	}

	public ModelDocumentationExcels RummageTrashcan()
	{
	  CheckTimeStamp();
	  OnAccess();
	  // Parentless and read-only, so Add on it throws before it could touch the missing parent; it
	  // takes over this root and where clause.
	  ModelDocumentationExcels TrashCollection = new ModelDocumentationExcels(null, true);
	  TrashCollection.m_isTrash = true;
	  TrashCollection.Root(this.Root());
	  TrashCollection.m_WhereClause = m_WhereClause;

	  foreach (object obj in m_trashcan) {
		ModelDocumentationExcel member = (ModelDocumentationExcel) ((System.Collections.DictionaryEntry) obj).Value;
		if (member!=null) {
		TrashCollection.m_diction.Add(member.Identification(), member);
		}
	  }
	  // Loads only when the cache is empty, then records each loaded member in m_trashcan by
	  // identification.
	  if (TrashCollection.Count==0) {
		 try {
		     TrashCollection.Refresh(true);
		     foreach (AlnoLix.Tree.DataObjectBase obj in TrashCollection) {
				 m_trashcan[obj.Identification()] = obj;
			 }
        } catch (System.Exception ex) {
        	// A failing load is logged, not rethrown; the caller then gets null if nothing was
        	// found.
        	AlnoLix.Tools.Log.LOG.WriteError(ex);
        }
	  }
	  if (TrashCollection.Count==0) {
		return null;
	  } else {
		return TrashCollection;
	  }
	}

	public ModelDocumentationExcel this[string memberName]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			ModelDocumentationExcel obj; 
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
		// Bypasses the indexer, so it returns false instead of throwing.
		return (!(Name(name) == null));
	}

	private ModelDocumentationExcel Name(string membername) {
		if (membername==null) {
			return null;
		}
		ModelDocumentationExcel member = null;
		ModelDocumentationExcelsEnumerator enumerator = GetEnumerator();
		while (enumerator.MoveNext())
		{
			member = enumerator.Current;
			if (member!=null) {
				if (member.Name!=null) {
					// Names are compared upper-cased, so case is ignored; the first match in
					// enumeration order is returned, and members with a null name never match.
					if (member.Name.ToUpper().Equals(membername.ToUpper())) {
						return member;
					}
				}
			}
		}
	  return null;
	}


	
	public override string ObjectType()
	{
		// This type name also appears in the collection's not-found and read-only exceptions.
		return "ModelDocumentationExcel";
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
		return true;
	}

	internal Model Parent
	{
		get
		{
			// The cast fails with InvalidCastException for a non-Model parent and returns null in
			// the trash collection.
			return (Model) m_Parent;
		}
	}
					
	protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
	{
		// The ID column must hold Guid text, or the Guid constructor throws here.
		Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
		ModelDocumentationExcel member = this.Root().Factory.CreateModelDocumentationExcel(id,this,IsReadOnly);
		if (member!=null) {
			// A member that is already valid or checked out keeps its state; only others take the
			// row's values.
			if (!(member.IsValid || member.IsCheckedout)) {
				member.Refresh(dr);
			}
			try {
				// Missing or null StampStatus data, or a failure in InitStatus or PostInitialize,
				// is swallowed, and the member is returned anyway.
				EObjectStatus currentStamp = (EObjectStatus) System.Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(currentStamp,false);
				member.PostInitialize();
			} catch (System.Exception) {
			  return member;
			}
		}
		return member;
	}
		
	public ModelDocumentationExcel Add()
	{
		Guid nextId = System.Guid.NewGuid();
		return Add(nextId);
	}

	public ModelDocumentationExcel Add(Guid id)
	{
	   OnAccess();
	   ModelDocumentationExcel retobj = null;
	   // Read-only collections throw; a null from the factory adds nothing and returns null.
	   if (!IsReadOnly) {
	   	   ModelDocumentationExcel newObject = this.Root().Factory.CreateModelDocumentationExcel(id,this,IsReadOnly);
		   if (newObject!=null) {
		   	newObject.InitStatus(EObjectStatus.New, true);
			// The owning model's identification is set before PostInitialize runs and before the
			// member enters the collection.
			newObject.IDModel = m_Parent.Identification();		   	
		   	newObject.PostInitialize();
		   	this.AddMemberToCollection(newObject);
		   	retobj = newObject;
		   }
	   } else {
		 throw new CollectionIsReadOnlyException(ObjectType());
	   }
	   return retobj;
	} 
	
	public class ModelDocumentationExcelsEnumerator
	{
		private System.Collections.IEnumerator baseEnumerator;

		public ModelDocumentationExcelsEnumerator(System.Collections.IEnumerator baseEnum)
		{
			baseEnumerator = baseEnum;
		}
		
		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();
		}
		
		public ModelDocumentationExcel Current
		{
			get
			{
				object obj = baseEnumerator.Current;
				// Current casts each DictionaryEntry's Value; reading it before MoveNext fails in
				// the underlying enumerator.
				return (ModelDocumentationExcel) ((System.Collections.DictionaryEntry)obj).Value;
			}
		}
		
		public void Reset()
		{
			baseEnumerator.Reset();
		}
	}
}



}
