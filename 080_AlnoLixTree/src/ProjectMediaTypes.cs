/*
 * Collection of a project's media types, indexed by GUID, by position, by case-insensitive name
 * and by an EProjectMediaType value mapped to a fixed GUID. The typed accessors call
 * CheckTimeStamp and OnAccess before touching the dictionary. Members are built from rows by
 * CreateMember or created by Add through the root's factory. RummageTrashcan gathers trashed
 * members into a separate read-only collection, falling back to a data load when memory holds
 * none.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ProjectMediaTypes : DataCollectionBase
	{
		protected internal ProjectMediaTypes( DataObjectBase Parent , bool ReadOnly ):base( Parent , ReadOnly )
		{
		}
		/// <summary>
		/// Unknown keys return null, or throw when the root's IndexerThrowsException is set.
		/// </summary>
		public ProjectMediaType this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object obj = m_diction[key];
				if ( obj == null && Root().IndexerThrowsException )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType() , key );
				return (ProjectMediaType)obj;
			}
		}
		/// <summary>
		/// Maps a position to a member, either by counting through the dictionary or, when an order
		/// list exists, through the ID stored at that position.
		/// </summary>
		public ProjectMediaType this[int Index]
		{
			get
			{
				int pos = -1;
				ProjectMediaType obj = null;
				if ( m_orderlist == null )
				{
					ProjectMediaTypesEnumerator enm = GetEnumerator();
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
						// Appends every member ID not yet in the order list at the next position,
						// so a short list grows to cover all members before the index is used.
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

		public ProjectMediaTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectMediaTypesEnumerator( base.GetEnumerator() );
		}

		/// <summary>
		/// Builds a read-only trash collection with this root and where clause, filled from the
		/// in-memory trashcan.
		/// </summary>
		public ProjectMediaTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			
			ProjectMediaTypes trash = new ProjectMediaTypes(null, true);
			trash.m_isTrash = true ;
			trash.Root( this.Root() );
			trash.m_WhereClause = this.m_WhereClause;
			foreach ( object obj  in m_trashcan )
			{
				ProjectMediaType trashed = (ProjectMediaType)((DictionaryEntry)obj).Value;
				if ( trashed != null )
					trash.m_diction.Add( trashed.Identification() , trashed );
			}
			// The fallback load runs only for an empty trash, and what it finds is stored back
			// into m_trashcan. Failures go to the log and leave the trash empty, so the method
			// then returns null.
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
		public ProjectMediaType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ProjectMediaType obj = this.Name(memberName);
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
		/// The comparison upper-cases both names; null input returns null at once, and the first
		/// match in enumeration order is returned.
		/// </summary>
		private ProjectMediaType Name( string membername )
		{
			if ( membername == null )
				return null;

			ProjectMediaType obj = null;
			ProjectMediaTypesEnumerator enumerator = GetEnumerator();
			while( enumerator.MoveNext() )
			{
				obj = enumerator.Current;
				if ( obj != null && obj.Name != null && obj.Name.ToUpper().Equals( membername.ToUpper() ) )
					return obj;
			}
			return null;
		}
		
		/// <summary>
		/// Converts the enum value to its GUID with ProjectMediaType.GetEnumID, then follows the
		/// Guid indexer's null-or-throw rule.
		/// </summary>
		public ProjectMediaType this[EProjectMediaType enumKey]
		{
			get{
				Guid g = ProjectMediaType.GetEnumID(enumKey);
				return this[g];
			}
		}

		public override string ObjectType()
		{
			return "ProjectMediaType";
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

		/// <summary>
		/// Returns false, unlike the data source and role authorization collections beside it.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return false;
		}

		/// <summary>
		/// The ID column must hold GUID text, and the row is applied only to an instance that is
		/// neither valid nor checked out.
		/// </summary>
		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			Guid g = new Guid( dr[IdentificationColumn()].ToString() );
			ProjectMediaType obj = this.Root().Factory.CreateProjectMediaType( g , this , IsReadOnly );
			
			if ( obj != null && !obj.IsValid && ! obj.IsCheckedout )
				obj.Refresh( dr );

			try
			{
				// The status is set to New no matter what the row holds; any exception in this
				// block is swallowed.
				EObjectStatus stampstatus = EObjectStatus.New;
				obj.InitStatus( stampstatus , false );
				obj.PostInitialize();
			}
			catch ( Exception )
			{
			}
			return obj;
		}

		public ProjectMediaType Add()
		{
			return Add( Guid.NewGuid() );
		}

		/// <summary>
		/// Throws CollectionIsReadOnlyException when read-only; otherwise the new member is marked
		/// New, initialized and added before being returned.
		/// </summary>
		public ProjectMediaType Add( Guid id )
		{
			OnAccess();

			ProjectMediaType obj = null;
			if ( ! IsReadOnly )
			{
				obj = this.Root().Factory.CreateProjectMediaType( id , this , IsReadOnly );
				if ( obj != null )
				{
					// 剛新增資料時
					obj.InitStatus( EObjectStatus.New , true );
					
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
		/// Typed wrapper over the dictionary enumerator that casts each entry's value to
		/// ProjectMediaType.
		/// </summary>
		public class ProjectMediaTypesEnumerator
		{
			private IEnumerator baseEnumerator;
		
			public ProjectMediaTypesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			public ProjectMediaType Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ProjectMediaType)((DictionaryEntry)obj).Value;
				}
			}
		
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
