using System.Collections;
using System.Data;
using System;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;
using ServerAPI = AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
	/// <summary>
	/// 	ModelReplicationItems
	/// </summary>
	public class ModelReplicationItems : DataCollectionBase
	{
		
		protected internal ModelReplicationItems(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			
		}



		
		public ModelReplicationItem this[System.Guid key] 
		{
			get 
			{
				CheckTimeStamp(); // make sure that the TimeStamp of the collection is still valid if not then re-initiallize the collection
				OnAccess();
				object returnValue = m_diction[key];
				if (returnValue == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ModelReplicationItem)returnValue;
			}
		}
		
		

		public ModelReplicationItem this[int Index] 
		{
			get 
			{
				int counter = -1;
				ModelReplicationItem returnValue = null;
				if (m_orderlist == null)
				{
					foreach ( ModelReplicationItem t in this )
					{
						counter++;
						returnValue=t ;
						if (counter == Index)
						{
							return t;
						}
					}
				}
				else
				{
					// An index past the ordered list means items were added since it was built;
					// they are appended in dictionary order.
					if (Index >= m_orderlist.Count)
					{
						// this may happen if new objects have been created, added but not saved
						// syncronise the ordinal collection
						ModelReplicationItem temp; 
						foreach (DictionaryEntry elem in m_diction)
						{
							temp = (ModelReplicationItem)elem.Value;
							if (!m_orderlist.ContainsValue(temp.Identification()))
							{
								m_orderlist.Add(m_orderlist.Count, temp.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						return this[id];
					}
					
				}
				return null;
			}
		}
		
		public ModelReplicationItemsEnumerator GetEnumerator()
		{
			CheckTimeStamp(); // make sure that the TimeStamp of the collection is still valid if not then re-initiallize the collection
			OnAccess();
			return new ModelReplicationItemsEnumerator(base.GetEnumerator());
		}

		public ModelReplicationItems RummageTrashcan()
		{
			CheckTimeStamp(); // make sure that the TimeStamp of the collection is still valid if not then re-initiallize the collection
			OnAccess();
			// A detached, read-only collection with the same filter; it shares the item objects
			// but not the collection.
			ModelReplicationItems trashedCollection = new ModelReplicationItems(null, true); 
			trashedCollection.m_isTrash = true;
			trashedCollection.Root(this.Root());
			trashedCollection.m_WhereClause = this.m_WhereClause;
			
			foreach(DictionaryEntry trashedObject in this.m_trashcan)
			{
				ModelReplicationItem dWObject = (ModelReplicationItem)trashedObject.Value; 
				if (dWObject != null)
				{
					trashedCollection.m_diction.Add(dWObject.Identification(), dWObject);
				}
			}
			
			// An empty local trashcan does not mean nothing was deleted, so the database is asked
			// for deleted rows.
			if (trashedCollection.Count == 0)
			{
				// if no objects have already been deleted (and still reside in the trashcan) then the 
				// objects may have been deleted in another instance of DataWarehouse
				// an attempt should then be made to retrieve the deleted objects from the database
				try
				{
					trashedCollection.Refresh(true);
					foreach (DataObjectBase dWObject in trashedCollection)
					{
						// Rows found in the database are stored in this collection's trashcan so
						// the next call finds them locally.
						m_trashcan[((ModelReplicationItem)dWObject).Identification()] = dWObject;
					}
				}
				catch (Exception e)
				{
					LOG.WriteError(e);
				}
			}
			
			// Returns null rather than an empty collection when no deleted item can be found.
			if (trashedCollection.Count == 0)
			{
				// no deleted object can be retrieved from the database
				return null;
			}
			else
			{
				return trashedCollection;
			}
			

		}


		
		public ModelReplicationItem this[string memberName] 
		{
			get 
			{
				CheckTimeStamp(); // make sure that the TimeStamp of the collection is still valid if not then re-initiallize the collection
				OnAccess();
				ModelReplicationItem returnValue = Name(memberName);
				if (returnValue == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
				return returnValue;
			}
		}

		

		public bool ContainsName(string name)
		{
			return (!(this.Name(name) == null));
		}		
		

		private ModelReplicationItem Name(string membername )
		{

			if (membername == null)
			{
				return null;
			}
			
			ModelReplicationItem returnValue = null;
			foreach ( ModelReplicationItem t in this )
			{
				returnValue=t ;
				if (returnValue != null) 
				{
					// Names are compared case-insensitively with ToUpper; items with a null name
					// never match.
					if ( (t).Name != null && (t).Name.ToUpper().Equals(membername.ToUpper()))
					{
						return t;
					}
				}
			}
			returnValue = null;
			return returnValue;
		}



		public override string ObjectType()
		{
			return  ModelReplicationItem.ObjectName(); 
		}
		
		internal override string IdentificationColumn()
		{
			return ModelReplicationItem.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return ModelReplicationItem.OBJECTGROUP_SSO;
		}
		
		internal override bool MultipleParentType()
		{
			return true;
		}
		

		
		
		
		/// <summary>
		/// 	Parent
		/// </summary>
		internal ModelReplication Parent 
		{
			get 
			{
				return (ModelReplication) m_Parent;
			}
		}
		
		
		
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid theKey = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ModelReplicationItem hObject = this.Root().Factory.CreateModelReplicationItem(theKey, this, IsReadOnly);
			if(hObject != null)
			{	
				// An item already valid or checked out from the cache keeps its state instead of
				// being overwritten by this row.
				if (!hObject.IsValid && !hObject.IsCheckedout)
				{
					hObject.Refresh(dr);
				}
				try
				{
					// When the row has no StampStatus column, the exception is swallowed and
					// neither InitStatus nor PostInitialize runs.
					AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					hObject.InitStatus(status, false);
					hObject.PostInitialize();
				}
				catch (Exception)
				{
					// In the base classes the StampStatus member may not exists, so it should throw an exception
				}
			}
			return hObject;
		}
        
        public ModelReplicationItem Add()
        {
            return this.Add(System.Guid.NewGuid());
        }
		
		public ModelReplicationItem Add(System.Guid id)
		{
			OnAccess();	
			ModelReplicationItem returnValue;
			
			returnValue = null;
			if (!this.IsReadOnly)
			{
				ModelReplicationItem hObject = this.Root().Factory.CreateModelReplicationItem(id, this, this.IsReadOnly);
				if(hObject != null)
				{
					hObject.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					// The parent ID is set before PostInitialize and before the item joins the
					// collection.
					hObject.IDModelReplication =this.m_Parent.Identification();
					hObject.PostInitialize();
					this.AddMemberToCollection(hObject);
					returnValue = hObject;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}

			
			return returnValue;
		}






		public class ModelReplicationItemsEnumerator
		{
			IEnumerator baseEnumerator;
			public ModelReplicationItemsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator=baseEnum;

			}
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			public ModelReplicationItem Current
			{
				get
				{
					object obj;
					obj = this.baseEnumerator.Current;
					return (ModelReplicationItem) (((DictionaryEntry)obj).Value);
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}

}
