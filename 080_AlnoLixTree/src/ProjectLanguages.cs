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
	/// Collection class for ProjectLanguage
	/// </summary>
	public class ProjectLanguages : DataCollectionBase
	{
		#region Construction
	
		/// <summary>
		/// Parent may be null, as RummageTrashcan does for its detached read-only copy; Add then
		/// needs a non-null parent for IDProject.
		/// </summary>
		protected internal ProjectLanguages(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		#endregion
		
		#region Properties
		/// <summary>
		/// Access ProjectLanguage by ProjectLanguage ID
		/// </summary>
		public ProjectLanguage this[System.Guid key]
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
				
				return(ProjectLanguage)tempObj;
			}
		}
		
		/// <summary>
		/// Access ProjectLanguage by position within the ordered list
		/// </summary>
		public ProjectLanguage this[int Index]
		{
			get
			{
				// Starts at -1 so the first item counted is position 0; a negative or too large
				// Index falls through and returns null.
				int count = -1;
				ProjectLanguage tempObj = null;								
				
				// With no order list, position follows the dictionary's enumeration order, which
				// is not guaranteed to be insertion order.
				if(m_orderlist == null)
				{
					ProjectLanguagesEnumerator tempEnum = GetEnumerator();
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
					// Members added after the order list was built get positions appended at the
					// end, so existing positions stay stable.
					if(Index >= m_orderlist.Count)
					{
						//The collection has changed since the last call of this method
						//We need to update the orderlist by adding new DataObjects
						foreach(DictionaryEntry ObjEntry in m_diction)
						{
							DataObjectBase ObjBase = (DataObjectBase)ObjEntry.Value;
							Guid id = ObjBase.Identification();
							// The ContainsValue check stops an id from being given two positions
							// when the list is topped up more than once.
							if(!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, ObjBase.Identification());
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];					
						// Going through the Guid indexer repeats the timestamp check and may throw
						// if the member has since gone and the Root throws on misses.
						return this[id];
					}
				}

				return null;
			}
		}
	
		/// <summary>
		/// Get iterator
		/// </summary>
		public ProjectLanguagesEnumerator GetEnumerator()
		{	
			CheckTimeStamp();

            OnAccess();
			
			return new ProjectLanguagesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Get deleted project languages 
		/// </summary>
		public ProjectLanguages RummageTrashcan()
		{
			CheckTimeStamp();

            OnAccess();

            // The copy is read-only and has no parent, so Add on it throws
            // CollectionIsReadOnlyException.
            ProjectLanguages ret = new ProjectLanguages(null, true);
			ret.m_isTrash=true;
			ret.Root(Root());

			// Copying the where clause makes a database refresh of the trash select within the
			// same scope as this collection.
			ret.m_WhereClause = m_WhereClause;
			

			foreach(DictionaryEntry ObjEntry in m_trashcan)
			{
				ProjectLanguage member = (ProjectLanguage)ObjEntry.Value;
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
						// Caches what was loaded so the next call is answered from memory.
						m_trashcan[child.Identification()] = child;
					}
				}
				catch(Exception e)
				{
					// A failed load is logged, not thrown, and the caller only sees null.
					Log.LOG.WriteError(e);
				}

			}

			// An empty trash is reported as null, never as an empty collection, so callers must
			// test for null.
			if (ret.Count==0)
				return null;
			
			return ret;
		
		}

		#endregion
		
		#region Methods

		/// <summary>
		/// Access ProjectLanguage by name
		/// </summary>
        public ProjectLanguage this[string memberName]
		{
			get
			{
				CheckTimeStamp();

                OnAccess();
				
				ProjectLanguage tempObj = Name(memberName);
					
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
		/// Name match is case-insensitive via ToUpper; the first match in enumeration order wins if
		/// names repeat, and a null name gives null.
		/// </summary>
		private ProjectLanguage Name(string membername)
		{
			if (membername == null)
				return null;

			ProjectLanguage tempObj = null;
			
			ProjectLanguagesEnumerator tempEnum = GetEnumerator();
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
			return "ProjectLanguage";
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

		internal Project Parent
		{
			get
			{
				return (Project)m_Parent;
			}
		}
		#endregion

		#region Refreshing
	    
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column is parsed from its string form, so a value that is not a Guid throws
			// here.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ProjectLanguage tempObj = Root().Factory.CreateProjectLanguage(id, this, IsReadOnly);			
           
			// If tempObj is already a member, just reload the member attributes from the database
			if (tempObj != null && !tempObj.IsValid && !tempObj.IsCheckedout)
				tempObj.Refresh(dr);
            // A missing or non-numeric StampStatus column is swallowed, and then neither
            // InitStatus nor PostInitialize runs.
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
		/// Add a new ProjectLanguage.
		/// </summary>
		public ProjectLanguage Add()
		{
                return Add(Guid.NewGuid());
		}
		/// <summary>
		/// Add a new ProjectLanguage.
		/// </summary>
		public ProjectLanguage Add(Guid id)
		{	
            OnAccess();
			ProjectLanguage tempObj = null;
			if (!IsReadOnly)
            {                
                tempObj = Root().Factory.CreateProjectLanguage(id, this, IsReadOnly);
				if (tempObj != null)
				{
					// Initialize the workflow informations concerning the new object
					tempObj.InitStatus(EObjectStatus.New, true);

                    // Initialize default values for attributes

                    tempObj.IDProject = m_Parent.Identification();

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

		public class ProjectLanguagesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ProjectLanguagesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ProjectLanguage Current
			{
				get 
				{
					object TempObj = baseEnumerator.Current;
					return(ProjectLanguage)((DictionaryEntry)TempObj).Value;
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
