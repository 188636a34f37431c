/*
 * Typed collection of ModelImportExportColumn objects built on DataCollectionBase, keyed by Guid
 * and owned by a ModelImportExport parent. Rows from the database become members through
 * CreateMember, and Add creates fresh ones, both via the root's factory. Lookups by Guid, position
 * or name, and GetEnumerator, first call the base class's CheckTimeStamp and OnAccess.
 * RummageTrashcan hands back a separate read-only, parentless collection of trashed columns,
 * filled from the m_trashcan cache or, when the cache is empty, loaded and then cached.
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



public class ModelImportExportColumns : AlnoLix.Tree.DataCollectionBase
{

	protected internal ModelImportExportColumns(DataObjectBase Parent,bool ReadOnly)
		: base(Parent,ReadOnly)
	{
	}

	public ModelImportExportColumn this[Guid key]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			object obj = m_diction[key];
			// An absent key gives null, which becomes MemberDoesNotExistOrIsNotAccessibleException
			// only when the root's IndexerThrowsException is set.
			if (obj==null) {
				if (this.Root().IndexerThrowsException) {
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
			}
			return (ModelImportExportColumn) obj;
		}
	}

	public ModelImportExportColumn this[int Index]
	{
		get
		{
			int iter = -1;
			ModelImportExportColumn obj=null;
        
			// No order list means the index walks the dictionary's enumeration order; running off
			// the end returns null.
			if (this.m_orderlist==null) {
				AlnoLix.Tree.ModelImportExportColumns.ModelImportExportColumnsEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
						iter = iter + 1;
						obj = enumerator.Current;
						if (iter == Index) {
							return obj;
						}
				}
			} else {
				// A position past the order list first appends each member not yet listed at the
				// next free key, so the list grows without gaps. Example: three listed columns and
				// two unlisted; Index 4 appends them at keys 3 and 4, then returns the second.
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
					// Delegates to the Guid indexer, so its time-stamp check and null-or-throw
					// rule also apply here.
					return this[rootId];
				}
			}
			return null;
		}
	}

	public ModelImportExportColumnsEnumerator GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new ModelImportExportColumnsEnumerator(base.GetEnumerator());
	}

	public ModelImportExportColumns RummageTrashcan()
	{
	  CheckTimeStamp();
	  OnAccess();
	  // The trash collection is read-only and has no parent, so Add on it throws before touching a
	  // parent; it copies this root and where clause.
	  ModelImportExportColumns TrashCollection = new ModelImportExportColumns(null, true);
	  TrashCollection.m_isTrash = true;
	  TrashCollection.Root(this.Root());
	  TrashCollection.m_WhereClause = m_WhereClause;

	  foreach (object obj in m_trashcan) {
		ModelImportExportColumn member = (ModelImportExportColumn) ((System.Collections.DictionaryEntry) obj).Value;
		if (member!=null) {
		TrashCollection.m_diction.Add(member.Identification(), member);
		}
	  }
	  // Only when nothing is cached does it call Refresh, then caches each loaded column in
	  // m_trashcan by identification.
	  if (TrashCollection.Count==0) {
		 try {
		     TrashCollection.Refresh(true);
		     foreach (AlnoLix.Tree.DataObjectBase obj in TrashCollection) {
				 m_trashcan[obj.Identification()] = obj;
			 }
        } catch (System.Exception ex) {
        	// Errors from the load are logged and swallowed; the emptiness test below then yields
        	// null.
        	AlnoLix.Tools.Log.LOG.WriteError(ex);
        }
	  }
	  if (TrashCollection.Count==0) {
		return null;
	  } else {
		return TrashCollection;
	  }
	}

	public ModelImportExportColumn this[string memberName]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			ModelImportExportColumn obj; 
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
		// Calls Name rather than the indexer, so it reports false and never throws.
		return (!(Name(name) == null));
	}

	private ModelImportExportColumn Name(string membername) {
		if (membername==null) {
			return null;
		}
		ModelImportExportColumn member = null;
		ModelImportExportColumnsEnumerator enumerator = GetEnumerator();
		while (enumerator.MoveNext())
		{
			member = enumerator.Current;
			if (member!=null) {
				if (member.Name!=null) {
					// Upper-casing both names makes the match case-insensitive; the first match in
					// enumeration order is returned, and unnamed columns are ignored.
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
		// This type name is what the not-found and read-only exceptions report.
		return "ModelImportExportColumn";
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

	internal ModelImportExport Parent
	{
		get
		{
			// The cast throws InvalidCastException for a parent of another type and returns null
			// for the parentless trash collection.
			return (ModelImportExport) m_Parent;
		}
	}
					
	protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
	{
		// Non-Guid text in the ID column makes the constructor throw before the factory is
		// reached.
		Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
		ModelImportExportColumn member = this.Root().Factory.CreateModelImportExportColumn(id,this,IsReadOnly);
		if (member!=null) {
			// Only a column that is neither valid nor checked out is refreshed from the row.
			if (!(member.IsValid || member.IsCheckedout)) {
				member.Refresh(dr);
			}
			try {
				// If the StampStatus column is missing or null, or InitStatus or PostInitialize
				// fails, the exception is dropped and the column is returned as it stands.
				EObjectStatus currentStamp = (EObjectStatus) System.Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(currentStamp,false);
				member.PostInitialize();
			} catch (System.Exception) {
			  return member;
			}
		}
		return member;
	}
		
	public ModelImportExportColumn Add()
	{
		Guid nextId = System.Guid.NewGuid();
		return Add(nextId);
	}

	public ModelImportExportColumn Add(Guid id)
	{
	   OnAccess();
	   ModelImportExportColumn retobj = null;
	   // A read-only collection throws; a factory that returns null leaves the collection
	   // unchanged and yields null.
	   if (!IsReadOnly) {
	   	   ModelImportExportColumn newObject = this.Root().Factory.CreateModelImportExportColumn(id,this,IsReadOnly);
		   if (newObject!=null) {
		   	newObject.InitStatus(EObjectStatus.New, true);
			// The owning import/export's identification is stored before PostInitialize runs and
			// before the column is added.
			newObject.IDModelImportExport = m_Parent.Identification();		   	
		   	newObject.PostInitialize();
		   	this.AddMemberToCollection(newObject);
		   	retobj = newObject;
		   }
	   } else {
		 throw new CollectionIsReadOnlyException(ObjectType());
	   }
	   return retobj;
	} 
	
	public class ModelImportExportColumnsEnumerator
	{
		private System.Collections.IEnumerator baseEnumerator;

		public ModelImportExportColumnsEnumerator(System.Collections.IEnumerator baseEnum)
		{
			baseEnumerator = baseEnum;
		}
		
		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();
		}
		
		public ModelImportExportColumn Current
		{
			get
			{
				object obj = baseEnumerator.Current;
				// Each underlying DictionaryEntry's Value is cast to the column type; reading it
				// before MoveNext fails in the underlying enumerator.
				return (ModelImportExportColumn) ((System.Collections.DictionaryEntry)obj).Value;
			}
		}
		
		public void Reset()
		{
			baseEnumerator.Reset();
		}
	}
}



}
