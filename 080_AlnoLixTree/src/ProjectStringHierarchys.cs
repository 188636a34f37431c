using System;
using System.Collections;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Pool;
using log=AlnoLix.Tools.Log.LOG;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{		
	/// <summary>
	/// Enumeration over a collection of <c>ProjectStringHierarchy</c> objects.
	/// </summary>
	public class ProjectStringHierarchys : DataCollectionBase
	{	
		#region Implementation

		protected internal ProjectStringHierarchys(DataObjectBase Parent,bool ReadOnly):
				base(Parent,ReadOnly)
		{
		}
		/// <summary>
		/// Retrieve/Update the ProjectStringHierarchy object with the specified key.
		/// </summary>
		/// <remarks>
		/// <p>
		/// Request/set for a non existing ProjectStringHierarchy shall raise an
		/// <see cref="AlnoLix.ServerAPI.MemberDoesNotExistOrIsNotAccessibleException"></see> exception.
		/// </p>
		/// </remarks>
		public ProjectStringHierarchy this [Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				if (obj == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return ((ProjectStringHierarchy)obj);
			}
		}
		public ProjectStringHierarchy this[int Index]
		{
			get
			{
				int i = -1 ;
				ProjectStringHierarchy obj = null ;
				// With no order list, position follows the dictionary's enumeration order.
				if (m_orderlist == null)
				{
					ProjectStringHierarchys.ProjectStringHierarchysEnumerator enumerator = GetEnumerator();
					while( enumerator.MoveNext() )
					{
						i = i + 1 ;
						obj = enumerator.Current ;
						if ( i == Index )
						{
							return obj;
						}
					}
				}
				else
				{
					// An index past the order list first appends every loaded member not yet
					// listed, in dictionary order. For example, with 3 IDs listed and 5 members
					// loaded, index 4 appends the two missing IDs at positions 3 and 4.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase dataObjectBase=(DataObjectBase) de.Value;
							Guid guid=dataObjectBase.Identification();
							if (!m_orderlist.ContainsValue(guid))
							{
								m_orderlist.Add(m_orderlist.Count, dataObjectBase.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid objID = m_orderlist[Index];
						// This goes through the Guid indexer, so a listed ID whose member is gone
						// throws when IndexerThrowsException is set.
						return this[objID];
					}
				}
				
				return null;
			}
		}
		
		/// <summary>
		/// Create and return a new instance of enumerator.
		/// </summary>
		public ProjectStringHierarchys.ProjectStringHierarchysEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectStringHierarchys.ProjectStringHierarchysEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Returns a read-only, parentless collection flagged as trash that shares this
		/// collection's where clause. Cached trash entries come first. The server is queried only
		/// when none are cached, and what it returns is then cached in m_trashcan. Load errors are
		/// logged, not thrown. The result is null, not an empty collection, when nothing is found.
		/// </summary>
		public ProjectStringHierarchys RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ProjectStringHierarchys result = new ProjectStringHierarchys(null,true);
			result.m_isTrash = true;
			result.Root(Root());
			result.m_WhereClause = m_WhereClause;
			
			foreach (object item in m_trashcan)
			{
				ProjectStringHierarchy obj=(ProjectStringHierarchy)((DictionaryEntry)item).Value;
				if(obj !=null )		result.m_diction.Add(obj.Identification(),obj);
			}
			
			if (result.Count == 0)
			{
				try
				{
					result.Refresh(true);
					foreach(DataObjectBase member in result)
						m_trashcan[member.Identification()]=member;
						
				}
				catch (Exception ex)
				{
					log.WriteError(ex);
				}
				
			}
			
			if (result.Count == 0)
				return null;
			
			return result;
		}
		
		/// <summary>
		/// Retrieve/Update the ProjectStringHierarchy object with the specified name.
		/// </summary>
		/// <remarks>
		/// <p>
		/// Request/set for a non existing ProjectStringHierarchy shall raise an
		/// <see cref="AlnoLix.ServerAPI.MemberDoesNotExistOrIsNotAccessibleException"></see> exception.
		/// </p>
		/// </remarks>
		public ProjectStringHierarchy this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ProjectStringHierarchy obj = Name(memberName);
				if (obj == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return obj;
			}
		}
		/// <summary>
		/// Check whether a ProjectStringHierarchy with the specified name exists in collection.
		/// </summary>
		public bool ContainsName(string name)
		{
			return Name(name) == null ? false : true ;
		}

		private ProjectStringHierarchy Name(string membername)
		{
			if (membername == null) return null;
			
			ProjectStringHierarchy obj = null;
			ProjectStringHierarchys.ProjectStringHierarchysEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                obj = enumerator.Current;
                // Names match ignoring case, by upper-casing both sides. Members with a null name
                // never match, and the first match in enumeration order wins.
                if (obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return obj;
                }
            }			
			return null;
		}
		
		public override string ObjectType()
		{
			return "ProjectStringHierarchy" ;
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

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid tmpfactID = new Guid(dr[IdentificationColumn()].ToString());
			ProjectStringHierarchy mem=Root().Factory.CreateProjectStringHierarchy(tmpfactID,this,IsReadOnly);

			// Members that are already valid or checked out are not refreshed from the row, so
			// their cached or locally edited values stay.
			if(mem!=null && !mem.IsValid && !mem.IsCheckedout)
				mem.Refresh(dr);
	
			try
			{
				// A missing or non-numeric StampStatus leaves the status as it was, because the
				// exception is swallowed. If mem is null, this block throws, the exception is
				// swallowed as well, and null is returned.
				EObjectStatus stat=(EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				mem.InitStatus(stat,false);
				mem.PostInitialize();
			}
			catch(Exception)
			{}
			return mem;
		}
		/// <summary>
		/// Create and add a new instance of project string hierarchy. New object will have a uniquely generated identificationGiven value.
		/// </summary>
		public ProjectStringHierarchy Add()
		{
			return Add(Guid.NewGuid()) ;
		}

		/// <summary>
		/// Create and add a new instance of project string hierarchy with the specified identificationGiven value. <b>This method must be given a 
		/// precalculated unique ID when called.</b>
		/// </summary>
		public ProjectStringHierarchy Add(System.Guid id)
		{
			OnAccess();
			ProjectStringHierarchy obj = null;
			if ( !IsReadOnly )
			{
				ProjectStringHierarchy mem=Root().Factory.CreateProjectStringHierarchy(id,this,IsReadOnly);
				if(mem!=null)
				{
					// The new member is marked impNew and tied to the parent project before
					// PostInitialize, then added.
					mem.InitStatus(EObjectStatus.New,true);
				
					// This needs m_Parent to be set. A collection without a parent throws here.
					mem.IDProject=m_Parent.Identification();
					mem.PostInitialize();
					AddMemberToCollection(mem);
					obj = mem;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj ;
		}
		
		#endregion
		#region Nested type: ProjectStringHierarchysEnumerator
		/// <summary>
		/// Enumerator for collection of <see cref="ProjectStringHierarchys"/> objects
		/// </summary>
		public class ProjectStringHierarchysEnumerator
		{
			private IEnumerator baseEnumerator;

			#region Implementation
			
			public ProjectStringHierarchysEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			/// <summary>
			/// Move to the next <c>ProjectStringHierarchy</c> object within the collection.
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Return the current <c>ProjectStringHierarchy</c> object within the collection.
			/// </summary>
			public ProjectStringHierarchy Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return ((ProjectStringHierarchy)((DictionaryEntry) obj).Value);
				}
			}
			
			/// <summary>
			/// Set the enumerator before the first <c>ProjectStringHierarchy</c> object.
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
			#endregion
		}
		#endregion
	}
}
