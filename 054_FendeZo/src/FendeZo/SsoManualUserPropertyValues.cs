/*
 * Holds the SsoManualUserPropertyValue members of one parent as a COM-visible collection on
 * DataCollectionBase, which supplies m_Collection, m_trashcan, m_Parent and the CheckTimeStamp and
 * OnAccess hooks. Reads by Guid, by position and through the strong enumerator call CheckTimeStamp
 * and then OnAccess first, while Add calls OnAccess only. Members come from database rows through
 * CreateMember, or are created fresh by Add, in both cases through Root.Factory. A member made by
 * Add is linked to the parent's identification through IDCombAuthObj. This collection reports
 * itself as an Sso member and names its type SsoPropertyValue.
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
	#region Collection SsoManualUserPropertyValues

	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]	
	[Guid( "7e69173c-993b-460d-8be4-fce27c9222a8" )]
	[Description("The collection object for data type SsoManualUserPropertyValue")]
	public class SsoManualUserPropertyValues : DataCollectionBase
	{
		protected internal SsoManualUserPropertyValues( DataObjectBase Parent, bool ReadOnly ) : base( Parent , ReadOnly  )
		{
		}

		/// <summary>
		/// Yields members in the order m_Collection.Values keeps, not by key. Item(int) counts
		/// positions in this order.
		/// </summary>
		internal SsoManualUserPropertyValuesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoManualUserPropertyValuesEnumerator( m_Collection.Values.GetEnumerator() );      
		}

		/// <summary>
		/// Returns a SsoManualUserPropertyValue object by key. the function returns an exception if the key does not exist.
		/// </summary>
		[Description("Returns a SsoManualUserPropertyValue object by key. the function returns an exception if the key does not exist.")]
		[DispId( 50000 )]
		public SsoManualUserPropertyValue ItemByGuid( string key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				// new Guid throws on a null or badly formatted key. That error, like the
				// missing-member exception, reaches the caller as a COMTreeException.
				object obj = m_Collection[new Guid( key )];
        
				if (obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType() , key );
				}
        
				return (SsoManualUserPropertyValue)obj;
			}
			catch(Exception e)
			{
				throw new COMTreeException( e );
			}
		}

		/// <summary>
		/// Returns a SsoManualUserPropertyValue object by key. the function returns an exception if the key does not exist.
		/// </summary>
		internal SsoManualUserPropertyValue ItemByGuid( Guid key ) 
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
        
				return (SsoManualUserPropertyValue)obj;
			}
			catch(Exception e)
			{
				throw new COMTreeException( e );
			}
		}
    
		/// <summary>
		/// Returns a SsoManualUserPropertyValue object by numeric index. The function returns null if no SsoManualUserPropertyValue object with the given index was found.
		/// </summary>
		[Description("Returns a SsoManualUserPropertyValue object by numeric index. The function returns null if no SsoManualUserPropertyValue object with the given index was found.")]
		[DispId( 50001 )]
		public SsoManualUserPropertyValue Item(int Index)
		{
			try
			{
				// The counter starts at -1 and rises before the compare, so Index 0 is the first
				// member yielded. A negative Index, or one at or past the count, returns null.
				int i = -1;
				SsoManualUserPropertyValue result = null;

				SsoManualUserPropertyValuesEnumerator tempEnumerator = GetStrongEnumerator();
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
		/// Returns the deleted SsoManualUserPropertyValues which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[Description("Returns the deleted SsoManualUserPropertyValues which were moved to the trashcan. A checkin empties the trashcan.")]
		[DispId( 50005 )]
		public SsoManualUserPropertyValues Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				// The trash view has no parent, is read-only, is marked with m_isTrash and shares
				// this collection's Root.
				SsoManualUserPropertyValues result = new SsoManualUserPropertyValues( null, true );
				result.m_isTrash = true;
				result.SetRoot( this.Root );

				foreach (DictionaryEntry result_enumerator in m_trashcan)
				{
					SsoManualUserPropertyValue o = (SsoManualUserPropertyValue)result_enumerator.Value;
        
					if(o!=null) 
					{
						result.m_Collection.Add( o.Identification() , o );
					}
				}

				// The view refreshes only when m_trashcan held nothing. Members found by the
				// refresh are cached in m_trashcan by identification for later calls. A refresh
				// error is logged and swallowed.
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

				// An empty trash returns null rather than an empty collection.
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


		/// <summary>
		/// SsoPropertyValue is the type name passed to MemberDoesNotExistOrIsNotAccessibleException
		/// and CollectionIsReadOnlyException.
		/// </summary>
		[ComVisible(false)]
		public override string ObjectType()
		{
			return "SsoPropertyValue";
		}
    


		internal override string IdentificationColumn()
		{
			return "ID";
		}

		internal override bool IsSsoMember()
		{
			return true;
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
		/// Casts m_Parent, so reading this throws InvalidCastException when the parent is another
		/// DataObjectBase type. On the trash view, whose parent is null, it yields null.
		/// </summary>
		internal SsoManualUser Parent
		{
			get
			{
				return (SsoManualUser)m_Parent;
			}
		}



		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			Guid id =  new Guid( dr[IdentificationColumn()].ToString() );
			SsoManualUserPropertyValue m = this.Root.Factory.CreateSsoManualUserPropertyValue( id , this ,this.IsReadOnly);

			// A member that is valid and checked out keeps its current values, and any other
			// member is refreshed from the row.
			if(m != null )
				if( !m.IsValid || !m.IsCheckedout )
					m.Refresh(dr);

			// A missing or non-numeric StampStatus, or any other failure here, is ignored, and the
			// member is returned without InitStatus or PostInitialize.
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
		/// Create a new SsoManualUserPropertyValue object and add it to the collection
		/// </summary>
		[Description("Create a new SsoManualUserPropertyValue object and add it to the collection")]
		[DispId( 50010 )]
		public SsoManualUserPropertyValue Add()
		{
			try
			{
				OnAccess();
				SsoManualUserPropertyValue result = null;
        
				if (IsReadOnly == false)
				{
					Guid id = System.Guid.NewGuid();
					SsoManualUserPropertyValue m = this.Root.Factory.CreateSsoManualUserPropertyValue( id , this ,this.IsReadOnly );

					if(m!=null) 
					{
						m.InitStatus( AlnoLix.ServerAPI.Database.EObjectStatus.New , true );
						// IDCombAuthObj takes the parent's identification after InitStatus and
						// before PostInitialize and AddMemberToCollection.
						m.IDCombAuthObj = this.m_Parent.Identification();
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
	
		internal class SsoManualUserPropertyValuesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public SsoManualUserPropertyValuesEnumerator( System.Collections.IEnumerator baseEnum )
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoManualUserPropertyValue Current
			{
				get
				{
					object tempObject = baseEnumerator.Current;
          
					return (SsoManualUserPropertyValue)tempObject;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
	#endregion
}
