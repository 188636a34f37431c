using System;
using System.Data;
using AlnoLix.ServerLibrary;
using DWITree = AlnoLix.Tree;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Represents a generically typed collection of <see cref="ModelPreferredRole"/> objects. 
	/// </summary>
	public class ModelPreferredRoles: DataCollectionBase
	{
		
		protected internal ModelPreferredRoles(DataObjectBase Parent, bool ReadOnly):base( Parent, ReadOnly)
		{	
		}
		#region DataCollectionBase stuff. 
		///<summary>
		///<p>Returns the <see cref="ModelPreferredRole"/> object for the key specified. </p>
		///</summary>
		public ModelPreferredRole this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				if(obj == null && Root().IndexerThrowsException	){ throw new DWITree.MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key); }
				return (ModelPreferredRole)obj;
			}
		}
		///<summary>
		///<p>Returns the <see cref="ModelPreferredRole"/> object for the index specified. </p>
		///</summary>
		public ModelPreferredRole this[int Index]
		{
			get
			{
				int i = -1;
				ModelPreferredRole obj = null;
				if(m_orderlist == null )
				{
					ModelPreferredRolesEnumerator enu = GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						obj = enu.Current;
						if(i == Index) { return obj; }
					}
				}else
				{
					// Members added since the order list was built are appended in dictionary
					// order before the index is checked again.
					if (Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry entry in m_diction)
                        {
							DataObjectBase dataObjectBase = (DataObjectBase)entry.Value;
							Guid guid = dataObjectBase.Identification();
							if (!m_orderlist.ContainsValue(guid))
                            {
								m_orderlist.Add(m_orderlist.Count, dataObjectBase.Identification());
                            }
                        }
                    }
					if( Index < m_orderlist.Count )
					{
						Guid key = m_orderlist[Index];
						return this[key]; 
					}
					
				}
				
				return null; 
			}
		}
		
		public class ModelPreferredRolesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			public ModelPreferredRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelPreferredRole Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ModelPreferredRole)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		
		}
		
		/// <summary>
		/// Gets an Dictionary Enumerator for members in this Collection.
		/// </summary>
		/// <returns></returns>
		public  ModelPreferredRoles.ModelPreferredRolesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelPreferredRoles.ModelPreferredRolesEnumerator(base.GetEnumerator()); 
		} 
		
		/// <summary>
		/// Returns a collection of deleted <see cref="ModelPreferredRole"/> members.
		/// </summary>
		/// <returns>A <see cref="ModelPreferredRoles"/> collection<returns>
		public ModelPreferredRoles RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ModelPreferredRoles col = new ModelPreferredRoles(null, true); col.m_isTrash = true;
			col.Root(this.Root());
			col.m_WhereClause = m_WhereClause;
			foreach(System.Collections.DictionaryEntry entry in m_trashcan)
			{
				ModelPreferredRole item = (ModelPreferredRole)entry.Value;
				if(item != null) { col.m_diction.Add(item.Identification(), item); }
			}
			// Database is consulted only when no deleted members are held in memory; loaded items
			// are kept for later calls.
			if( col.Count == 0 )
			try
			{
				col.Refresh(true);
				foreach(ModelPreferredRole item in col ) { m_trashcan[item.Identification()] = item; }
			}
			catch(System.Exception e){ AlnoLix.Tools.Log.LOG.WriteError(e);  }
			// Returns null, never an empty collection, when there is nothing to recover.
			if( col.Count == 0 ) { return null;} 
			return col; 
		}


		/// <summary>
		/// Returns the object type of the members in this collection.
		/// </summary>
		public override string ObjectType() 
		{ 
			// Object type name differs from the member class name and is what the persistence
			// layer uses for this collection.
			return  "PreferredModelRoleAuthorizationObject"; 
		}
		internal override string IdentificationColumn(){ return "ID"; }
		/// <summary>
		/// Returns IsSso property
		/// </summary>
		internal override bool IsSsoMember()
		{
			return false;
		}
		/// <summary>
		/// Indicates if Object's parent can be different. if true, it can trow a CosIDMismatchException
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true; 
		}
		/// <summary>
		///	Indicates that objects in this collection can be checked out and checked in using ItemCheckout and ItemCheckin methods
		/// </summary>
		/// <returns>True if objects implements the CheckIn. Checkout stuff</returns>
		internal override bool CheckoutEnabled()
		{
			return true; // otherwise the BatchCheckin must be changed 
		}
		
		#endregion
		#region Public members
		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ModelPreferredRole item;
			item = Root().Factory.CreateModelPreferredRole(id, this, IsReadOnly);
			if (item != null && !item.IsValid && !item.IsCheckedout )
				item.Refresh(dr);
			// A missing or invalid StampStatus is ignored and the item keeps its default status
			// without PostInitialize.
			try
			{
				 AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				 item.InitStatus( status, false);
				 item.PostInitialize();
			}catch(Exception){}
			return item;
		}
		public ModelPreferredRole Add()
		{
			return Add(Guid.NewGuid());
		}
		public ModelPreferredRole Add(Guid id)
		{
			OnAccess();
			
			ModelPreferredRole retObj = null;
			if (!IsReadOnly)
			{
				ModelPreferredRole item;
				item = Root().Factory.CreateModelPreferredRole(id, this, IsReadOnly);
				if( item != null )
				{
					
					item.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
					// The model link is set only when the parent is a Model; under another parent
					// the new item stays unlinked.
					if(m_Parent is Model)
					{
						item.Model = (Model)m_Parent;
					}
					item.PostInitialize();
					AddMemberToCollection(item);
					retObj = item;
				}
			}else { throw new CollectionIsReadOnlyException(this.ObjectType()); }  
			return retObj;
		}
		#endregion
	}
}
