using System;
using System.Data;
using AlnoLix.ServerLibrary;
using DWITree = AlnoLix.Tree;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Represents a generically typed collection of <see cref="ModelSetStep"/> objects. 
	/// </summary>
	public class ModelSetSteps: DataCollectionBase
	{
		
		protected internal ModelSetSteps(DataObjectBase Parent, bool ReadOnly):base( Parent, ReadOnly)
		{	
		}
		#region DataCollectionBase stuff. 
		///<summary>
		///<p>Returns the <see cref="ModelSetStep"/> object for the key specified. </p>
		///</summary>
		public ModelSetStep this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				if(obj == null && Root().IndexerThrowsException	){ throw new DWITree.MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key); }
				return (ModelSetStep)obj;
			}
		}
		///<summary>
		///<p>Returns the <see cref="ModelSetStep"/> object for the index specified. </p>
		///</summary>
		public ModelSetStep this[int Index]
		{
			get
			{
				int i = -1;
				ModelSetStep obj = null;
				if(m_orderlist == null )
				{
					ModelSetStepsEnumerator enu = GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						obj = enu.Current;
						if(i == Index) { return obj; }
					}
				}else
				{
					// Members added since the order list was built are appended in dictionary
					// order, so a requested index past the list can still be found.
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
					// An index still out of range, or negative, returns null instead of throwing.
					if( Index < m_orderlist.Count )
					{
						Guid key = m_orderlist[Index];
						return this[key]; 
					}
					
				}
				
				return null; 
			}
		}
		
		public class ModelSetStepsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			public ModelSetStepsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelSetStep Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ModelSetStep)((System.Collections.DictionaryEntry)obj).Value;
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
		public  ModelSetSteps.ModelSetStepsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelSetSteps.ModelSetStepsEnumerator(base.GetEnumerator()); 
		} 
		
		/// <summary>
		/// Returns a collection of deleted <see cref="ModelSetStep"/> members.
		/// </summary>
		/// <returns>A <see cref="ModelSetSteps"/> collection<returns>
		public ModelSetSteps RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ModelSetSteps col = new ModelSetSteps(null, true); col.m_isTrash = true;
			col.Root(this.Root());
			col.m_WhereClause = m_WhereClause;
			foreach(System.Collections.DictionaryEntry entry in m_trashcan)
			{
				ModelSetStep item = (ModelSetStep)entry.Value;
				if(item != null) { col.m_diction.Add(item.Identification(), item); }
			}
			// Only when no deleted members are held in memory is the trash read from the database,
			// and the result is stored for later calls.
			if( col.Count == 0 )
			try
			{
				col.Refresh(true);
				foreach(ModelSetStep item in col ) { m_trashcan[item.Identification()] = item; }
			}
			catch(System.Exception e){ AlnoLix.Tools.Log.LOG.WriteError(e);  }
			// Callers get null, never an empty collection, when there is nothing to recover.
			if( col.Count == 0 ) { return null;} 
			return col; 
		}


		/// <summary>
		/// Returns the CLASSNAME of the members in this collection.
		/// </summary>
		public override string ObjectType() 
		{ 
			return  "ModelSetStep"; 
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
			// Returning false here would require changing the batch check-in.
			return true; // otherwise the BatchCheckin must be changed 
		}
		
		#endregion
		#region Public members
		/// <summary>
		/// The parent object of this collection. <see cref="DataObjectBase"/>
		/// </summary>
		internal new  ModelSet Parent
		{
			get{ return (ModelSet)m_Parent; }
		}
		
		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ModelSetStep item;
			item = Root().Factory.CreateModelSetStep(id, this, IsReadOnly);
			// Only items not yet valid and not checked out take the row values, so a local edit in
			// progress is not overwritten.
			if (item != null && !item.IsValid && !item.IsCheckedout )
				item.Refresh(dr);
			try
			{
				 // A missing or invalid StampStatus column is ignored, leaving the item in its
				 // default status without PostInitialize.
				 AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				 item.InitStatus( status, false);
				 item.PostInitialize();
			}catch(Exception){}
			return item;
		}
		public ModelSetStep Add()
		{
			return Add(Guid.NewGuid());
		}
		public ModelSetStep Add(Guid id)
		{
			OnAccess();
			
			ModelSetStep retObj = null;
			if (!IsReadOnly)
			{
				ModelSetStep item;
				item = Root().Factory.CreateModelSetStep(id, this, IsReadOnly);
				if( item != null )
				{
					
					item.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
					// The parent link is set before PostInitialize and before the item joins the
					// collection.
					item.IDModelSet = m_Parent.Identification();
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
