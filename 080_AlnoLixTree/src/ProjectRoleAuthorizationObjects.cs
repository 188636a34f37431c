/*
 * Collection of the authorization objects under a project role, indexed by GUID and by position.
 * The typed accessors call CheckTimeStamp and OnAccess first, and CreateMember turns each row into
 * a member with the row's stamp status. Add creates a member and links it to the parent when the
 * parent is a ProjectRole. RummageTrashcan collects trashed members into a separate read-only
 * collection, loading them from data when memory holds none.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ProjectRoleAuthorizationObjects : DataCollectionBase
	{
		protected internal ProjectRoleAuthorizationObjects( DataObjectBase Parent , bool ReadOnly ):base( Parent , ReadOnly )
		{
		}
		/// <summary>
		/// Returns the member stored under the key, or null, unless the root's
		/// IndexerThrowsException is set, in which case a missing key throws.
		/// </summary>
		public ProjectRoleAuthorizationObject this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object obj = m_diction[key];
				if ( obj == null && Root().IndexerThrowsException )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType() , key );
				return (ProjectRoleAuthorizationObject)obj;
			}
		}
		/// <summary>
		/// Uses enumeration order when there is no order list; otherwise the list is first extended
		/// with any unlisted member IDs, then the stored ID at Index is resolved by key.
		/// </summary>
		public ProjectRoleAuthorizationObject this[int Index]
		{
			get
			{
				int pos = -1;
				ProjectRoleAuthorizationObject obj = null;
				if ( m_orderlist == null )
				{
					ProjectRoleAuthorizationObjectsEnumerator enm = GetEnumerator();
					while ( enm.MoveNext() )
					{
						pos++;
						obj = enm.Current;
						if ( pos == Index )
							return obj;
					}
				}
				else // 如果有 OrderList 資訊
				{
					// 但 OrderList 資訊長度不足，則需更新
					if ( Index >= m_orderlist.Count )
					{
						foreach( DictionaryEntry entry in m_diction )
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid memberId = member.Identification();
							if ( ! m_orderlist.ContainsValue( memberId ) )
								m_orderlist.Add( m_orderlist.Count , member.Identification() );
						}
					}					

					if ( Index < m_orderlist.Count )
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}

		public ProjectRoleAuthorizationObjectsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectRoleAuthorizationObjectsEnumerator( base.GetEnumerator() );
		}

		/// <summary>
		/// The new collection has no parent, is read-only and flagged as trash, and copies this
		/// collection's where clause and root.
		/// </summary>
		public ProjectRoleAuthorizationObjects RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			
			ProjectRoleAuthorizationObjects trash = new ProjectRoleAuthorizationObjects(null, true);
			trash.m_isTrash = true ;
			trash.Root( this.Root() );
			trash.m_WhereClause = this.m_WhereClause;
			foreach ( object obj  in m_trashcan )
			{
				ProjectRoleAuthorizationObject trashed = (ProjectRoleAuthorizationObject)((DictionaryEntry)obj).Value;
				if ( trashed != null )
					trash.m_diction.Add( trashed.Identification() , trashed );
			}
			// An empty trash triggers Refresh(true), and each loaded member is cached in
			// m_trashcan under its ID; exceptions are logged, not thrown.
			if ( trash.Count == 0 )
			{
				try
				{
					trash.Refresh( true );
					foreach ( DataObjectBase member in  trash )
						this.m_trashcan[member.Identification()] = member;
				}
				catch( Exception ex)
				{
					Log.LOG.WriteError( ex );
				}
			}


			if ( trash.Count == 0 )
				return null;
			return trash;
		}

		public override string ObjectType()
		{
			return "ModelRoleAuthorizationObject";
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

		/// <summary>
		/// The row's ID column must be GUID text; an instance that is already valid or checked out
		/// keeps its state instead of being refreshed.
		/// </summary>
		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			Guid g = new Guid( dr[IdentificationColumn()].ToString() );
			ProjectRoleAuthorizationObject obj = this.Root().Factory.CreateProjectRoleAuthorizationObject( g , this , IsReadOnly );
			
			if ( obj != null && !obj.IsValid && ! obj.IsCheckedout )
				obj.Refresh( dr );

			try
			{
				// The StampStatus column is converted to an integer and then to the status enum;
				// any failure skips status setup and PostInitialize silently.
				EObjectStatus stampstatus = (EObjectStatus)Convert.ToInt32( dr["StampStatus"] );
				obj.InitStatus( stampstatus , false );
				obj.PostInitialize();
			}
			catch ( Exception )
			{
			}
			return obj;
		}

		public ProjectRoleAuthorizationObject Add()
		{
			return Add( Guid.NewGuid() );
		}

		/// <summary>
		/// Read-only collections throw CollectionIsReadOnlyException; a null factory result is
		/// returned as null without being added.
		/// </summary>
		public ProjectRoleAuthorizationObject Add( Guid id )
		{
			OnAccess();

			ProjectRoleAuthorizationObject obj = null;
			if ( ! IsReadOnly )
			{
				obj = this.Root().Factory.CreateProjectRoleAuthorizationObject( id , this , IsReadOnly );
				if ( obj != null )
				{
					// 剛新增資料時
					obj.InitStatus( EObjectStatus.New , true );
					// The role link is set only when the owning object is a ProjectRole, and
					// always before PostInitialize runs.
					if ( m_Parent is ProjectRole )
						obj.ProjectRole = (ProjectRole)m_Parent;

					// 呼叫原始碼中另行定義的所屬初始化方法
					obj.PostInitialize();

					// 加入此集合
					AddMemberToCollection( obj );

					// 視概念而定，回傳新立之結構
				}
			}
			else
				throw new CollectionIsReadOnlyException( ObjectType() );
			return obj;
		}

		/// <summary>
		/// Casts each DictionaryEntry value from the base enumerator to
		/// ProjectRoleAuthorizationObject for typed iteration.
		/// </summary>
		public class ProjectRoleAuthorizationObjectsEnumerator
		{
			private IEnumerator baseEnumerator;
		
			public ProjectRoleAuthorizationObjectsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			public ProjectRoleAuthorizationObject Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ProjectRoleAuthorizationObject)((DictionaryEntry)obj).Value;
				}
			}
		
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
