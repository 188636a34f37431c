/*
 * Collection of a project's data sources, indexed by GUID, by position and by case-insensitive
 * name. Every typed accessor calls CheckTimeStamp and OnAccess before reading the underlying
 * dictionary. Rows become members through the factory in CreateMember, and Add creates new members
 * linked to the parent project. RummageTrashcan gathers trashed members into a separate read-only
 * collection, loading them from the data layer when none are held in memory.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ProjectDataSources : DataCollectionBase
	{
		protected internal ProjectDataSources( DataObjectBase Parent , bool ReadOnly ):base( Parent , ReadOnly )
		{
		}
		/// <summary>
		/// Returns null for an unknown key, or throws MemberDoesNotExistOrIsNotAccessibleException
		/// when the root's IndexerThrowsException is set.
		/// </summary>
		public ProjectDataSource this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object obj = m_diction[key];
				if ( obj == null && Root().IndexerThrowsException )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType() , key );
				return (ProjectDataSource)obj;
			}
		}
		/// <summary>
		/// Without an order list, position follows dictionary enumeration; with one, the position
		/// maps to a member ID that is then resolved through the Guid indexer.
		/// </summary>
		public ProjectDataSource this[int Index]
		{
			get
			{
				int pos = -1;
				ProjectDataSource obj = null;
				if ( m_orderlist == null )
				{
					ProjectDataSourcesEnumerator enm = GetEnumerator();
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
						// Members missing from the order list are appended at the next free
						// position. For example, with two ordered IDs and three members, the third
						// member gets position 2, so Index 2 then resolves.
						foreach( DictionaryEntry entry in m_diction )
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid memberId = member.Identification();
							if ( ! m_orderlist.ContainsValue( memberId ) )
								m_orderlist.Add( m_orderlist.Count , member.Identification() );
						}
					}					

					// An index still beyond the list after it was topped up, or a negative index,
					// which throws when reading the order list, never reaches null here cleanly;
					// out-of-range high indexes fall through to null.
					if ( Index < m_orderlist.Count )
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}

		public ProjectDataSourcesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectDataSourcesEnumerator( base.GetEnumerator() );
		}

		/// <summary>
		/// The result is a separate read-only collection flagged as trash, sharing this root and
		/// where clause, so it selects the same scope of rows.
		/// </summary>
		public ProjectDataSources RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			
			ProjectDataSources trash = new ProjectDataSources(null, true);
			trash.m_isTrash = true ;
			trash.Root( this.Root() );
			trash.m_WhereClause = this.m_WhereClause;
			// The in-memory trashcan entries are copied first, and their IDs are the keys of the
			// new collection.
			foreach ( object obj  in m_trashcan )
			{
				ProjectDataSource trashed = (ProjectDataSource)((DictionaryEntry)obj).Value;
				if ( trashed != null )
					trash.m_diction.Add( trashed.Identification() , trashed );
			}
			// Only when nothing was held in memory does it load from the data layer, then caches
			// the loaded members back into m_trashcan so the next call finds them. Load errors are
			// logged and not rethrown.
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


			// An empty trash gives null rather than an empty collection.
			if ( trash.Count == 0 )
				return null;
			return trash;
		}
		public ProjectDataSource this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ProjectDataSource obj = this.Name(memberName);
				if ( obj == null && Root().IndexerThrowsException )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType() , memberName );
				return obj;

			}
		}
		public bool ContainsName( string name )
		{
			return this.Name( name ) != null;
		}
		/// <summary>
		/// The match is case-insensitive through ToUpper on both sides, and the first match in
		/// enumeration order wins; a null name, or members whose Name is null, never match.
		/// </summary>
		private ProjectDataSource Name( string membername )
		{
			if ( membername == null )
				return null;

			ProjectDataSource obj = null;
			ProjectDataSourcesEnumerator enumerator = GetEnumerator();
			while( enumerator.MoveNext() )
			{
				obj = enumerator.Current;
				if ( obj != null && obj.Name != null && obj.Name.ToUpper().Equals( membername.ToUpper() ) )
					return obj;
			}
			return null;
		}
		
		public override string ObjectType()
		{
			return "ProjectDataSource";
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
			get{ 
				return (Project)m_Parent;
			}
		}

		/// <summary>
		/// The ID and IDDatabaseProvider columns must hold GUID text, because new Guid throws on
		/// anything else.
		/// </summary>
		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			Guid g = new Guid( dr[IdentificationColumn()].ToString() );
			ProjectDataSource obj = this.Root().Factory.CreateProjectDataSource( g/*資料來源編號*/, new Guid( dr["IDDatabaseProvider"].ToString() ) , this , IsReadOnly );
			
			// Refreshing from the row is skipped for a checked-out or already valid instance, so
			// its current state is not overwritten.
			if ( obj != null && !obj.IsValid && ! obj.IsCheckedout )
				obj.Refresh( dr );

			// StampStatus is read as an integer status. Any exception here, including a missing
			// column, is caught, and the member is returned without InitStatus or PostInitialize.
			try
			{
				EObjectStatus stampstatus = (EObjectStatus)Convert.ToInt32( dr["StampStatus"] );
				obj.InitStatus( stampstatus , false );
				obj.PostInitialize();
			}
			catch ( Exception )
			{
			}
			return obj;
		}

		public ProjectDataSource Add( Guid idIDDatabaseProvider )
		{
			return Add( Guid.NewGuid() /*資料來源編號*/, idIDDatabaseProvider );
		}

		/// <summary>
		/// Throws CollectionIsReadOnlyException on a read-only collection, and returns null when
		/// the factory gives no object.
		/// </summary>
		public ProjectDataSource Add( Guid id/*資料來源編號*/, Guid idIDDatabaseProvider )
		{
			OnAccess();

			ProjectDataSource obj = null;
			if ( ! IsReadOnly )
			{
				obj = this.Root().Factory.CreateProjectDataSource( id/*資料來源編號*/, idIDDatabaseProvider , this , IsReadOnly );
				if ( obj != null )
				{
					// 剛新增資料時
					obj.InitStatus( EObjectStatus.New , true );
					// The provider ID and the project link are set before PostInitialize, so
					// initialization sees them; IDProject comes from the parent object's
					// identification.
					obj.DatabaseProviderID = idIDDatabaseProvider;
					obj.IDProject = this.m_Parent.Identification();
					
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

		public class ProjectDataSourcesEnumerator
		{
			private IEnumerator baseEnumerator;
		
			public ProjectDataSourcesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			public ProjectDataSource Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ProjectDataSource)((DictionaryEntry)obj).Value;
				}
			}
		
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
