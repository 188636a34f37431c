using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection class for ModelScriptParameter
	/// </summary>
	public class ModelScriptParameters : DataCollectionBase
	{
		#region Construction
	
		/// <summary>
		/// Parent may be null, as RummageTrashcan does for its detached read-only copy; Add then
		/// needs a non-null parent for IDModelScript.
		/// </summary>
		protected internal ModelScriptParameters(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		#endregion
		
		#region Properties
		/// <summary>
		/// Access ModelScriptParameter by ModelScriptParameter ID
		/// </summary>
		public ModelScriptParameter this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();

                OnAccess();

				// A missing key gives null here rather than an exception, so the Root setting
				// alone decides whether the caller sees null or a throw.
				object tempObj = m_diction[key];
				
				// Behavior when item doesn't exist in collection
				if (tempObj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				
				return(ModelScriptParameter)tempObj;
			}
		}
		
		/// <summary>
		/// Access ModelScriptParameter by position within the ordered list
		/// </summary>
		public ModelScriptParameter this[int Index]
		{
			get
			{
				// Starts at -1 so the first item counted is position 0; an index out of range
				// returns null.
				int count = -1;
				ModelScriptParameter tempObj = null;								
				
				if(m_orderlist == null)
				{
					ModelScriptParametersEnumerator tempEnum = GetEnumerator();
					while(tempEnum.MoveNext())
					{
						count++;
						tempObj = tempEnum.Current;
						if(count == Index)				
							return tempObj;
					}
				}
				else
				{
					// Members added later are appended to the order list, so earlier positions
					// keep their ids.
					if(Index >= m_orderlist.Count)
					{
						//The collection has changed since the last call of this method
						//We need to update the orderlist by adding new DataObjects
						foreach(DictionaryEntry ObjEntry in m_diction)
						{
							DataObjectBase ObjBase = (DataObjectBase)ObjEntry.Value;
							Guid id = ObjBase.Identification();
							// The ContainsValue check stops an id from being given two positions.
							if(!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, ObjBase.Identification());
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];					
						return this[id];
					}
				}

				return null;
			}
		}
	
		/// <summary>
		/// Get iterator
		/// </summary>
		public ModelScriptParametersEnumerator GetEnumerator()
		{	
			CheckTimeStamp();

            OnAccess();
			
			return new ModelScriptParametersEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Get deleted model script parameters 
		/// </summary>
		public ModelScriptParameters RummageTrashcan()
		{
			CheckTimeStamp();

            OnAccess();

            // The read-only copy has no parent, so Add on it throws.
            ModelScriptParameters ret = new ModelScriptParameters(null, true);
			ret.m_isTrash=true;
			ret.Root(Root());

			ret.m_WhereClause = m_WhereClause;
			

			foreach(DictionaryEntry ObjEntry in m_trashcan)
			{
				ModelScriptParameter member = (ModelScriptParameter)ObjEntry.Value;
				if (member!=null)
					ret.m_diction.Add(member.Identification(), member);
			}

			//Let's get the collection from the DB if the collection has not been filled
			if (ret.Count==0)
			{
				try
				{
					ret.Refresh(true);
					foreach (DataObjectBase child in ret)
					{
						m_trashcan[child.Identification()] = child;
					}
				}
				catch(Exception e)
				{
					// A failed load is logged, not thrown, and the caller only sees null.
					Log.LOG.WriteError(e);
				}

			}

			// An empty trash is reported as null, never as an empty collection.
			if (ret.Count==0)
				return null;
			
			return ret;
		
		}

		#endregion
		
		#region Methods

		/// <summary>
		/// Access ModelScriptParameter by name
		/// </summary>
        public ModelScriptParameter this[string memberName]
		{
			get
			{
				CheckTimeStamp();

                OnAccess();
				
				ModelScriptParameter tempObj = Name(memberName);
					
				// Behavior when item doesn't exist in collection
				if (tempObj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				
				return tempObj;
			}
		}
		
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
		
		/// <summary>
		/// Case-insensitive match via ToUpper; the first match wins and a null name gives null.
		/// </summary>
		private ModelScriptParameter Name(string membername)
		{
			if (membername == null)
				return null;

			ModelScriptParameter tempObj = null;
			
			ModelScriptParametersEnumerator tempEnum = GetEnumerator();
			while (tempEnum.MoveNext())
			{
				tempObj = tempEnum.Current;
				if (tempObj != null)
					if ((tempObj.Name != null) && (tempObj.Name.ToUpper().Equals(membername.ToUpper())))
						return tempObj;
			}
		
			return null;
		}
	
		/// <summary>
		/// Object type
		/// </summary>
		public override string ObjectType()
		{
			return "ModelScriptParameter";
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

		internal ModelScript Parent
		{
			get
			{
				return (ModelScript)m_Parent;
			}
		}
		#endregion

		#region Refreshing
	    
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ModelScriptParameter tempObj = Root().Factory.CreateModelScriptParameter(id, this, IsReadOnly);			
           
			// If tempObj is already a member, just reload the member attributes from the database
			if (tempObj != null && !tempObj.IsValid && !tempObj.IsCheckedout)
				tempObj.Refresh(dr);
            // A missing StampStatus column is swallowed, and PostInitialize is skipped with it.
            try
            {
                EObjectStatus StampStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                tempObj.InitStatus(StampStatus, false);
                tempObj.PostInitialize();
            }
            catch (Exception)
            {
                // There's no StampStatus column here
            }
            
		    // Add To Collection
			return tempObj;
		}
		#endregion
		
		#region Add
		/// <summary>
		/// Add a new ModelScriptParameter.
		/// </summary>
		public ModelScriptParameter Add()
		{
                return Add(Guid.NewGuid());
		}
		/// <summary>
		/// Add a new ModelScriptParameter.
		/// </summary>
		public ModelScriptParameter Add(Guid id)
		{	
            OnAccess();
			ModelScriptParameter tempObj = null;
			if (!IsReadOnly)
            {                
                tempObj = Root().Factory.CreateModelScriptParameter(id, this, IsReadOnly);
				if (tempObj != null)
				{
					// Initialize the workflow informations concerning the new object
					tempObj.InitStatus(EObjectStatus.New, true);

                    // Initialize default values for attributes

                    tempObj.IDModelScript = m_Parent.Identification();

                    tempObj.PostInitialize();

					// Add the new created object to the collection
					AddMemberToCollection(tempObj);
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			
			return tempObj;
		}
		#endregion

		#region Enumerator

		public class ModelScriptParametersEnumerator
		{
			private IEnumerator baseEnumerator;

			public ModelScriptParametersEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelScriptParameter Current
			{
				get 
				{
					object TempObj = baseEnumerator.Current;
					return(ModelScriptParameter)((DictionaryEntry)TempObj).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		
	}
}
