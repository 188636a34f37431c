using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
	/// <summary>
	/// History collection of AleaHistory objects keyed by StampVersion, loaded for one parent
	/// object.
	/// </summary>
	[Guid( "d0d0e172-8b9d-40e4-9619-84b00eb4387e" )]
	[Description("The history collection object for data type Alea")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class AleaHistories : DictionaryBase
	{
		IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;

		internal AleaHistories( Root root )
		{
			m_diction = this;
			m_Root = root;
		}

		/// <summary>
		/// Tests if the member with the long/Key key is contained in this collection.
		/// </summary>
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		[DispId( 50000 )]
		public bool Contains( long key )
		{
			// Keys are StampVersion values, so this tests for a version number.
			return m_diction.Contains( key );
		}
    
		/// <summary>
		/// This method is empty and does nothing. It prevents from being executed.
		/// </summary>
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		[DispId( 50001 )]
		new public void Clear()
		{
		}
    
		/// <summary>
		/// Init the collection with the object related to the parent only
		/// </summary>
		[Description("Init the collection with the object related to the parent only")]
		[DispId( 50002 )]
		public void Init( DataObjectBase Parent )
		{
			try
			{
				// A null Parent keeps the previous parent; Init then fails on the first load if no
				// parent was ever set.
				if ( Parent != null )
				{
					m_Parent = Parent;
				}

				InitializeCollection();
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
    
    

		protected virtual bool InitializeCollection( )
		{
			// Members are loaded only while the collection is empty, so repeated Init calls do not
			// reload.
			if ( Count == 0 )
			{
				GetMembers();
				return true;
			}
			return false;
		}	
		
		
		private void GetMembers()
		{
			try
			{
                // The parent id is passed in upper case.
                DataTable dt = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType() ,m_Parent.Identification().ToString().ToUpper() );

                           foreach (DataRow dr in dt.Rows)
                           {
                               AleaHistory Member = this.CreateMember(dr);
                               if (Member != null)
                               {
                                   AddMemberToCollection(Member);
                               }
                           }
			}
			catch ( Exception ex )
			{
				throw ex;
			}
		}


		internal void AddMemberToCollection( AleaHistory Obj )
		{
			// Adding a second history with the same StampVersion throws, because the dictionary
			// rejects duplicate keys.
			this.m_diction.Add( Obj.StampVersion , Obj );
		}


		/// <summary>
		/// Returns a AleaHistory by index. Returns null if no AleaHistory with the given index was found.
		/// </summary>
		[Description("Returns a AleaHistory by index. Returns null if no AleaHistory with the given index was found.")]
		[DispId( 50010 )]
		public AleaHistory Item( int index )
		{
			// Order follows the dictionary enumeration, not version or time order.
			int i = -1;
			AleaHistory result = null;

			AleaHistoriesEnumerator tempEnumerator = GetEnumerator();
			while( tempEnumerator.MoveNext() )
			{
				result = tempEnumerator.Current;
				i++;

				if(i == index)
				{
					return result;
				}
			}

			return null;
		}


		private AleaHistoriesEnumerator GetEnumerator()
		{
			return new AleaHistoriesEnumerator( base.GetEnumerator() );
		}


		/// <summary>
		/// Returns a AleaHistory by time stamp.Returns null if no AleaHistory with the correct timestamp was found.
		/// </summary>
		[Description("Returns a AleaHistory by time stamp.Returns null if no AleaHistory with the correct timestamp was found.")]
		[DispId( 50011 )]
		public AleaHistory ItemByTime( DateTime Index )
		{			
			return this.TimeStamp( Index );
		}


		private AleaHistory TimeStamp( DateTime TimeStamp )
		{
			AleaHistory result = null;
			AleaHistoriesEnumerator tempEnumerator = GetEnumerator();
			while( tempEnumerator.MoveNext() )
			{
				result = tempEnumerator.Current;

				if(result != null)
				{
					// Needs an exact DateTime match; a time between two stamps returns null.
					if (result.StampTime.Equals(TimeStamp))
					{
						return result;
					}
				}
			}

			return null;
		}


		/// <summary>
		/// Returns a AleaHistory by version. Returns null if no AleaHistory with the given version was found.
		/// </summary>
		[Description("Returns a AleaHistory by version. Returns null if no AleaHistory with the given version was found.")]
		[DispId( 50012 )]
		public AleaHistory GetHistoryByVersion( int Version )
		{
			AleaHistory hist = null;

			AleaHistoriesEnumerator tempEnumerator = GetEnumerator();
			while( tempEnumerator.MoveNext() )
			{
				hist = tempEnumerator.Current;

				if( hist.StampVersion == Version)
				{
					return hist;
				}
			}

			return null;
		}

    
		protected internal AleaHistory CreateMember(DataRow dr)
		{
			AleaHistory result = new AleaHistory(m_Root, this.m_Parent);
			// Only the stamp fields are read here; member data is loaded later.
			if ( result != null ) 
			{
				result.RefreshStamp( dr );
			}

			return result;
		}
    
    
		public class AleaHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public AleaHistoriesEnumerator( IEnumerator baseEnum )
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public AleaHistory Current
			{
				get 
				{
					object tempObject = baseEnumerator.Current;
					return ( AleaHistory )((DictionaryEntry)tempObject).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
