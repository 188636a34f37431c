using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Aliases;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is the generated code based class representing a collection of ModelSQLList
	/// items. This code is based upon the code generation framework provided
	/// with the NObjects .NET Object/Relational mapping framework available at 
	/// http://www.nobjects.com/ 
	/// 
	/// The code generated is customized to all the object container and ownership 
	/// rules you defined in the DataWiz schema and it is highly strongly typed.
	/// 
	/// You cannot (and should not) directly create instances of this class. You 
	/// can only get instances of this class by accessing the appropriate properties 
	/// of the DataWiz business objects ModelSQLList.
	/// 
	/// You have to enable 'Lazy Loading' for this property to get exported. Click 'Help' for 
	/// more detailed information 
	/// (<see href="ms-help://DataWiz.NET/BaseClasses/ModelSQLList.htm#Lazy_Loading_link">Help</see>). 
	/// 
	/// Documentation for this business object:
	/// 
	/// SQL Calculaion list referent to a model
	/// </summary>
	public class ModelSQLLists : DataCollectionBase
	{
		//constructor
		// only derived classes can access constructor.

		protected internal ModelSQLLists(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
		{
		}

		/// <summary>
		/// Collection indexer for accessing items in the collection by key.
		/// </summary>
		public ModelSQLList this[Guid key]
		{
			get
			{
				// Every public read checks the timestamp and access first, so a stale or invalid
				// collection is dealt with before the dictionary is read.
				CheckTimeStamp();
				OnAccess();	
				Object tmp = m_diction[key];
				// A missing key gives null unless the root is set to make indexers throw.
				if ( tmp == null && Root().IndexerThrowsException )
				{									   
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ModelSQLList)tmp;				
			}		
		}
		/// <summary>
		/// Collection indexer for accessing items fast in the collection by index.
		/// </summary>
		public ModelSQLList this[int Index]
        {
            get
            {
                int count = -1;
                ModelSQLList o;
                // Without an order list, positions follow dictionary enumeration order, which is
                // not guaranteed to stay stable.
                if (m_orderlist == null)
                {
                    ModelSQLListsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        count++;
                        o = enumerator.Current;
                        if (count == Index)
                        {
                            return o;
                        }
                    }
                }
                else
                {
                    // The order list is filled lazily: members not yet listed get the next free
                    // position, so earlier positions never move.
                    if (Index >= m_orderlist.Count)
                    {
                        // create all missing elements in the m_orderlist to access quickly by index later.
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase objectBase = (DataObjectBase)entry.Value;
                            Guid id = objectBase.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                // The key is the current count, so positions stay dense from 0;
                                // for example three listed members mean the next one gets key 3.
                                m_orderlist.Add(m_orderlist.Count, objectBase.Identification());
                            }
                        }
                    }//if

                    if (Index < m_orderlist.Count)
                    {
                        Guid id = m_orderlist[Index];
                        // Goes through the Guid indexer, so the timestamp and access checks run
                        // again and a member removed from the dictionary gives null or throws.
                        return this[id];
                    }
                }//if
                return null;
            }
        }
	
		public ModelSQLListsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();	
			return (new ModelSQLListsEnumerator(((IEnumerable) this).GetEnumerator()));
		}		

		/// <summary>
		/// Returns the trashcan of this collection.
		/// 
		/// This method should be called to retrieve members from the trashcan. 
		/// The resulting ModelExistantCollection has WhereClause and Parent set as in current collection
		/// </summary>
		/// <returns>ModelExistantCollection</returns>
		public ModelSQLLists RummageTrashcan()		
		{
			CheckTimeStamp();
			OnAccess();	
			
			// The trash view is read-only and has no parent; only the root and where clause are
			// copied from this collection.
			ModelSQLLists col = new ModelSQLLists(null, true);
			col.m_isTrash = true;			
			col.Root(Root());			
			col.m_WhereClause = m_WhereClause;
			
			foreach (DictionaryEntry entry in m_trashcan)
			{
				ModelSQLList m = (ModelSQLList)entry.Value;
				if (m != null)
				{
					col.m_diction.Add(m.Identification(), m);							
				}
			}
			// The database is queried only when the cached trashcan is empty, and the loaded
			// members are cached for later calls.
			if (col.Count == 0)
			{
				try
				{
					col.Refresh(true);
					foreach (DataObjectBase member in col)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception e)
				{
					// A failed load is logged and ignored, so a database error looks the same as
					// an empty trashcan.
					AlnoLix.Tools.Log.LOG.WriteError(e);
				}
			}
			// Returns null instead of an empty collection when nothing is in the trash.
			if (col.Count == 0) return null;
			return col;			
		}
		/// <summary>
		/// Collection indexer for accessing items in the collection by Name.
		/// </summary>
		public ModelSQLList this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();	
				ModelSQLList o;
				o = Name(memberName);
				if (o == null && Root().IndexerThrowsException)
				{						
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}				
				return o;				
			}
		}
		
		public bool ContainsName(string name)
		{
			return !(Name(name) == null);
		}

		private ModelSQLList Name(string membername)
		{
			if (membername == null) return null;
			
			ModelSQLList o = null;
			ModelSQLListsEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				o = enumerator.Current;
				if (o != null)
				{
					// Names are compared without regard to case through ToUpper, and the first
					// match in enumeration order wins.
					if (o.Name != null && o.Name.ToUpper().Equals(membername.ToUpper()))
						return o;
				}
			}
			return null;
		}		
		//A short name for objects of this type
		public override string ObjectType()
		{
			return "ModelSQLList";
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
		
		//casting wrapper for parent type.
		internal Model Parent
		{
			get
			{
				return (Model)m_Parent;
			}
		}
		
		//This is Factory method pattern to enable overriding: 
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ModelSQLList o = Root().Factory.CreateModelSQLList(id, this, IsReadOnly);
			// A member that is already valid or checked out keeps its in-memory state instead of
			// being overwritten by the row.
			if (o != null && !o.IsValid && !o.IsCheckedout)
			{
				o.Refresh(dr);                
			}
			try
			{
				// Any failure here is swallowed, including a missing StampStatus column or a null
				// member, which then comes back as null.
				ServerAPI.Database.EObjectStatus status = (ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				o.InitStatus(status, false);
                o.PostInitialize();
			}
			catch (Exception)
			{				
			}
			return o;			
		}

		/// <summary>
		/// creates a new instance of ModelSQLList and causes
		/// it to be inserted into the correct data table.
		/// </summary>
		/// <returns>The newly created ModelSQLList object.
		/// </returns>
		public ModelSQLList Add()            
        {
			return Add(Guid.NewGuid());
		}
				
		/// <summary>
		/// creates a new instance of ModelSQLList and causes
		/// it to be inserted into the correct data table, with the defined id
		/// </summary>
		/// <returns>The newly created ModelSQLList object.
		/// </returns>
		public ModelSQLList Add(Guid id)
        {
			OnAccess();				
			ModelSQLList o = null;			
			// Read-only collections throw instead of returning null.
			if (!IsReadOnly)
			{
				o = Root().Factory.CreateModelSQLList(id,this, IsReadOnly);
				if (o != null)
				{
					// The member is marked checked out as new before IDModel is set, so the
					// setter's CanChange check lets the change through.
					o.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					// Ties the new member to the owning model; it is added only to this in-memory
					// collection until the member is saved.
					o.IDModel = m_Parent.Identification(); // change only in collection 
					o.PostInitialize();
					AddMemberToCollection(o);
				}			            	
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return o;
		}		
		
		public class ModelSQLListsEnumerator
        {
			private IEnumerator baseEnumerator;
			
			public ModelSQLListsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelSQLList Current
			{
				get
				{
					DictionaryEntry entry = (DictionaryEntry) baseEnumerator.Current;
					return (ModelSQLList) entry.Value;					
				}				
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
