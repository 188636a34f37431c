/*
 * Holds the AuthorizationSettingValue members of one parent as a COM-visible collection built on
 * DataCollectionBase, which supplies m_Collection, m_trashcan and the CheckTimeStamp and OnAccess
 * hooks. Lookups by Guid, by position and through the strong enumerator all run CheckTimeStamp and
 * then OnAccess before reading m_Collection, while Add runs OnAccess only. Database rows become
 * members through CreateMember, which gets the object from Root.Factory, refreshes it from the row
 * and sets its status. Add builds a new member the same way with a fresh Guid. Errors that leave
 * the public methods are wrapped in COMTreeException.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI;
using AlnoLix.Tools.Log;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid( "18db578e-e6a2-4dee-a1df-9266debb495e" )]
	[Description("The collection object for data type AuthorizationSettingValue")]
	public class AuthorizationSettingValues : DataCollectionBase
	{
		protected internal AuthorizationSettingValues( DataObjectBase Parent, bool ReadOnly ) : base( Parent , ReadOnly  )
		{
		}

		/// <summary>
		/// Walks m_Collection.Values, so members come out in whatever order that collection keeps,
		/// not by key. Item(int) depends on this order.
		/// </summary>
		internal AuthorizationSettingValuesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new AuthorizationSettingValuesEnumerator( m_Collection.Values.GetEnumerator() );      
		}

		/// <summary>
		/// Returns a AuthorizationSettingValue object by key. the function returns an exception if the key does not exist.
		/// </summary>
		[Description("Returns a AuthorizationSettingValue object by key. the function returns an exception if the key does not exist.")]
		[DispId( 50000 )]
		public AuthorizationSettingValue ItemByGuid( string key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				// new Guid throws on a null or badly formatted string. That error, like the
				// missing-member exception below, leaves the method as a COMTreeException.
				object obj = m_Collection[new Guid( key )];
        
				if (obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType() , key );
				}
        
				return (AuthorizationSettingValue)obj;
			}
			catch(Exception e)
			{
				throw new COMTreeException( e );
			}
		}

		/// <summary>
		/// Returns a AuthorizationSettingValue object by key. the function returns an exception if the key does not exist.
		/// </summary>
		internal AuthorizationSettingValue ItemByGuid( Guid key ) 
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				object obj = m_Collection[key];
        
				if (obj == null) 
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType() , key );
				}
        
				return (AuthorizationSettingValue)obj;
			}
			catch(Exception e)
			{
				throw new COMTreeException( e );
			}
		}
    
		/// <summary>
		/// Returns a AuthorizationSettingValue object by numeric index. The function returns null if no AuthorizationSettingValue object with the given index was found.
		/// </summary>
		[Description("Returns a AuthorizationSettingValue object by numeric index. The function returns null if no AuthorizationSettingValue object with the given index was found.")]
		[DispId( 50001 )]
		public AuthorizationSettingValue Item(int Index)
		{
			try
			{
				// The counter starts at -1 and is raised before the compare, so Index 0 returns
				// the first member. A negative Index, or one at or past the member count, falls
				// through to null.
				int i = -1;
				AuthorizationSettingValue result = null;

				AuthorizationSettingValuesEnumerator tempEnumerator = GetStrongEnumerator();
				while( tempEnumerator.MoveNext() )
				{
					i++;
					result = tempEnumerator.Current;

					if(i==Index) 
					{
						return result;
					}
				}

				return null;
			}
			catch(Exception e)
			{
				throw new COMTreeException( e );
			}
		}

		/// <summary>
		/// Returns the deleted AuthorizationSettingValues which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[Description("Returns the deleted AuthorizationSettingValues which were moved to the trashcan. A checkin empties the trashcan.")]
		[DispId( 50005 )]
		public AuthorizationSettingValues Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				// The trash view has no parent, is read-only, is flagged with m_isTrash and shares
				// this collection's Root.
				AuthorizationSettingValues result = new AuthorizationSettingValues( null, true );
				result.m_isTrash = true;
				result.SetRoot( this.Root );

				foreach (DictionaryEntry result_enumerator in m_trashcan)
				{
					AuthorizationSettingValue o = (AuthorizationSettingValue)result_enumerator.Value;
        
					if(o!=null) 
					{
						result.m_Collection.Add( o.Identification() , o );
					}
				}

				// The view refreshes itself only when m_trashcan held no members. Whatever the
				// refresh brings back is stored in m_trashcan by identification, so the next call
				// is served from there. A failing refresh is logged and not thrown.
				if(result.Count==0) 
				{
					try
					{
						result.Refresh( true );
						foreach( DataObjectBase member in result )
						{
							m_trashcan[ member.Identification() ] = member;
						}
					}
					catch(Exception e)
					{
						LOG.WriteError( e );
					}
				}

				// An empty trash gives null, not an empty collection.
				if(result.Count==0)
				{
					return null;
				}
				else 
				{
					return result;
				}
			}
			catch(Exception e)
			{
				throw new COMTreeException( e );
			}
		}


		[ComVisible(false)]
		public override string ObjectType()
		{
			return "AuthorizationSettingValue";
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


		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			Guid id =  new Guid( dr[IdentificationColumn()].ToString() );
			AuthorizationSettingValue m = this.Root.Factory.CreateAuthorizationSettingValue( id , this ,this.IsReadOnly);

			// A member that is both valid and checked out is not refreshed from the row, so its
			// current values stay in place.
			if(m != null )
				if( !m.IsValid || !m.IsCheckedout )
					m.Refresh(dr);

			// StampStatus is read as an int and cast to EObjectStatus. Any failure here, such as a
			// missing or non-numeric column, is ignored, and the member is returned without
			// InitStatus or PostInitialize.
			try 
			{
				AlnoLix.ServerAPI.Database.EObjectStatus s = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32( dr["StampStatus"] );
				m.InitStatus( s , false );
				m.PostInitialize();
			}
			catch(Exception)
			{
			}

			return m;
		}

		/// <summary>
		/// Create a new AuthorizationSettingValue object and add it to the collection
		/// </summary>
		[Description("Create a new AuthorizationSettingValue object and add it to the collection")]
		[DispId( 50010 )]
		public AuthorizationSettingValue Add()
		{
			try
			{
				OnAccess();
				AuthorizationSettingValue result = null;
        
				// A read-only collection throws CollectionIsReadOnlyException, which the catch
				// wraps in COMTreeException. A null from the factory returns null and adds
				// nothing.
				if (IsReadOnly == false)
				{
					Guid id = System.Guid.NewGuid();
					AuthorizationSettingValue m = this.Root.Factory.CreateAuthorizationSettingValue( id , this ,this.IsReadOnly );

					if(m!=null) 
					{
						// Status New is set before PostInitialize and before the member enters the
						// collection.
						m.InitStatus( AlnoLix.ServerAPI.Database.EObjectStatus.New , true );
						m.PostInitialize();
						AddMemberToCollection( m );
						result = m;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException( ObjectType() );
				}

				return result;
			}
			catch(Exception e)
			{
				throw new COMTreeException( e );
			}
		}
	
		internal class AuthorizationSettingValuesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public AuthorizationSettingValuesEnumerator( System.Collections.IEnumerator baseEnum )
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public AuthorizationSettingValue Current
			{
				get
				{
					object tempObject = baseEnumerator.Current;
          
					return (AuthorizationSettingValue)tempObject;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
