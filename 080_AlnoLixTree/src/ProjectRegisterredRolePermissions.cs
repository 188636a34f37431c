using System;
using System.Collections;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Pool;
using log=AlnoLix.Tools.Log.LOG;
namespace AlnoLix.Tree
{		
	/// <summary>
	/// Enumeration over a collection of <c>ProjectRegisterredRolePermission</c> objects.
	/// </summary>
	public class ProjectRegisterredRolePermissions : DataCollectionBase
	{	
		#region Implementation

		protected internal ProjectRegisterredRolePermissions(DataObjectBase Parent,bool ReadOnly):
				base(Parent,ReadOnly)
		{
		}
		/// <summary>
		/// Retrieve/Update the ProjectRegisterredRolePermission object with the specified key.
		/// </summary>
		/// <remarks>
		/// <p>
		/// Request/set for a non existing ProjectRegisterredRolePermission shall raise an
		/// <see cref="AlnoLix.ServerAPI.MemberDoesNotExistOrIsNotAccessibleException"></see> exception.
		/// </p>
		/// </remarks>
		public ProjectRegisterredRolePermission this [Guid key]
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
				return ((ProjectRegisterredRolePermission)obj);
			}
		}
		public ProjectRegisterredRolePermission this[int Index]
		{
			get
			{
				int i = -1 ;
				ProjectRegisterredRolePermission obj = null ;
				// With no order list, position follows the dictionary's enumeration order.
				if (m_orderlist == null)
				{
					ProjectRegisterredRolePermissions.ProjectRegisterredRolePermissionsEnumerator enumerator = GetEnumerator();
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
					// listed, in dictionary order, so members added later get positions after the
					// listed ones.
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
		public ProjectRegisterredRolePermissions.ProjectRegisterredRolePermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectRegisterredRolePermissions.ProjectRegisterredRolePermissionsEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Returns a read-only, parentless trash collection with this collection's where clause.
		/// Cached trash is used first, and the server is queried only when the cache is empty. Load
		/// errors are logged, and the method returns null when nothing is found.
		/// </summary>
		public ProjectRegisterredRolePermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ProjectRegisterredRolePermissions result = new ProjectRegisterredRolePermissions(null,true);
			result.m_isTrash = true;
			result.Root(Root());
			result.m_WhereClause = m_WhereClause;
			
			foreach (object item in m_trashcan)
			{
				ProjectRegisterredRolePermission obj=(ProjectRegisterredRolePermission)((DictionaryEntry)item).Value;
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
		
		public override string ObjectType()
		{
			// This value is the object type given to exceptions, and it differs from the class
			// name.
			return "RegisterredModelRolePermission" ;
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
		

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid tmpfactID = new Guid(dr[IdentificationColumn()].ToString());
			ProjectRegisterredRolePermission mem=Root().Factory.CreateProjectRegisterredRolePermission(tmpfactID,this,IsReadOnly);
			// Members that are already valid or checked out keep their current values and are not
			// refreshed from the row.
			if(mem!=null && !mem.IsValid && !mem.IsCheckedout)
				mem.Refresh(dr);
			try
			{
				// A bad or missing StampStatus is swallowed and leaves the status unchanged. A
				// null mem also throws inside this block and ends with null being returned.
				EObjectStatus stat=(EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				mem.InitStatus(stat,false);
				mem.PostInitialize();
			}
			catch(Exception)
			{}
			return mem;
		}
		/// <summary>
		/// Create and add a new instance of ProjectRegisterredRolePermission. New object will have a uniquely generated identificationGiven value.
		/// </summary>
		public ProjectRegisterredRolePermission Add()
		{
			return Add(Guid.NewGuid()) ;
		}

		/// <summary>
		/// Create and add a new instance of ProjectRegisterredRolePermission with the specified identificationGiven value. <b>This method must be given a 
		/// precalculated unique ID when called.</b>
		/// </summary>
		public ProjectRegisterredRolePermission Add(System.Guid id)
		{
			OnAccess();
			ProjectRegisterredRolePermission obj = null;
			if ( !IsReadOnly )
			{
				ProjectRegisterredRolePermission mem=Root().Factory.CreateProjectRegisterredRolePermission(id,this,IsReadOnly);
				if(mem!=null)
				{mem.InitStatus(EObjectStatus.New,true);
				
				// The role permission is linked only when the parent is a ProjectRolePermission.
				// Otherwise it is left unset.
				if (m_Parent is ProjectRolePermission) mem.ProjectRolePermission=(ProjectRolePermission)m_Parent;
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
		#region Nested type: ProjectRegisterredRolePermissionsEnumerator
		/// <summary>
		/// Enumerator for collection of <see cref="ProjectRegisterredRolePermissions"/> objects
		/// </summary>
		public class ProjectRegisterredRolePermissionsEnumerator
		{
			private IEnumerator baseEnumerator;

			#region Implementation
			
			public ProjectRegisterredRolePermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			/// <summary>
			/// Move to the next <c>ProjectRegisterredRolePermission</c> object within the collection.
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Return the current <c>ProjectRegisterredRolePermission</c> object within the collection.
			/// </summary>
			public ProjectRegisterredRolePermission Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return ((ProjectRegisterredRolePermission)((DictionaryEntry) obj).Value);
				}
			}
			
			/// <summary>
			/// Set the enumerator before the first <c>ProjectRegisterredRolePermission</c> object.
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
