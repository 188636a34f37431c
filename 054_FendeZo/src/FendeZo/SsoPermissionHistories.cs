/*
 * Keeps the stored past versions of one parent object in a DictionaryBase keyed by each entry's
 * StampVersion. Init records the parent. Only while the collection is empty, GetMembers asks
 * Root.Data.SelectHistoryIDs for rows matching the parent's object type and upper-cased
 * identification, turns each row into an SsoPermissionHistory through CreateMember and adds it.
 * The lookups by position, time stamp and version all scan the dictionary with the typed
 * enumerator, which unwraps each DictionaryEntry to its value.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
	[Guid( "0aca87ba-5fbc-4b88-9209-e219d4aa86d4" )]
	[Description("The history collection object for data type SsoPermission")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class SsoPermissionHistories : DictionaryBase
	{
		IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;

		internal SsoPermissionHistories( Root root )
		{
			// m_diction is this object seen as IDictionary, so Add and Contains go through
			// DictionaryBase's interface members to its inner hashtable.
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
				// A null Parent keeps whatever parent an earlier Init set. GetMembers reads
				// m_Parent, so some call must have supplied one.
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
    
        protected virtual bool InitializeCollection()
        {
            // Rows are loaded only into an empty collection. Because Clear on this type does
            // nothing, a second Init, even with another parent, keeps the members already loaded,
            // and this method returns false.
            if (Count == 0)
            {
                this.GetMembers();
                return true;
            }

            return false;
        }

		private void GetMembers()
		{
			try
			{
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                           foreach (DataRow dr in dt.Rows)
                           {
                               SsoPermissionHistory Member = this.CreateMember(dr);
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


		internal void AddMemberToCollection( SsoPermissionHistory Obj )
		{
			// Keys are StampVersion values. Two rows with the same version make Add throw, which
			// ends GetMembers and reaches the caller of Init as a COMTreeException.
			this.m_diction.Add( Obj.StampVersion , Obj );
		}


		/// <summary>
		/// Returns a SsoPermissionHistory by index. Returns null if no SsoPermissionHistory with the given index was found.
		/// </summary>
		[Description("Returns a SsoPermissionHistory by index. Returns null if no SsoPermissionHistory with the given index was found.")]
		[DispId( 50010 )]
		public SsoPermissionHistory Item( int index )
		{
			// Hashtable order is not version order, so index 0 is the first entry the enumerator
			// yields, not the oldest or newest version. An out-of-range index gives null.
			int i = -1;
			SsoPermissionHistory result = null;

			SsoPermissionHistoriesEnumerator tempEnumerator = GetEnumerator();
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


		private SsoPermissionHistoriesEnumerator GetEnumerator()
		{
			return new SsoPermissionHistoriesEnumerator( base.GetEnumerator() );
		}


		/// <summary>
		/// Returns a SsoPermissionHistory by time stamp.Returns null if no SsoPermissionHistory with the correct timestamp was found.
		/// </summary>
		[Description("Returns a SsoPermissionHistory by time stamp.Returns null if no SsoPermissionHistory with the correct timestamp was found.")]
		[DispId( 50011 )]
		public SsoPermissionHistory ItemByTime( DateTime Index )
		{			
			return this.TimeStamp( Index );
		}


		private SsoPermissionHistory TimeStamp( DateTime TimeStamp )
		{
			SsoPermissionHistory result = null;
			SsoPermissionHistoriesEnumerator tempEnumerator = GetEnumerator();
			while( tempEnumerator.MoveNext() )
			{
				result = tempEnumerator.Current;

				if(result != null)
				{
					// DateTime.Equals compares ticks, so a time that differs by any fraction of a
					// second finds nothing.
					if (result.StampTime.Equals(TimeStamp))
					{
						return result;
					}
				}
			}

			return null;
		}


		/// <summary>
		/// Returns a SsoPermissionHistory by version. Returns null if no SsoPermissionHistory with the given version was found.
		/// </summary>
		[Description("Returns a SsoPermissionHistory by version. Returns null if no SsoPermissionHistory with the given version was found.")]
		[DispId( 50012 )]
		public SsoPermissionHistory GetHistoryByVersion( int Version )
		{
			SsoPermissionHistory hist = null;

			SsoPermissionHistoriesEnumerator tempEnumerator = GetEnumerator();
			while( tempEnumerator.MoveNext() )
			{
				hist = tempEnumerator.Current;

				// Scans every entry rather than doing a keyed lookup. Version is compared with
				// StampVersion, the same value the entries are keyed by.
				if( hist.StampVersion == Version)
				{
					return hist;
				}
			}

			return null;
		}

    
		protected internal SsoPermissionHistory CreateMember(DataRow dr)
		{
            // Each history gets the shared Root and the current parent. RefreshStamp runs before
            // AddMemberToCollection reads StampVersion for the key.
            SsoPermissionHistory result = new SsoPermissionHistory(m_Root, this.m_Parent);
			if ( result != null ) 
			{
				result.RefreshStamp( dr );
			}

			return result;
		}
    
    
		public class SsoPermissionHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoPermissionHistoriesEnumerator( IEnumerator baseEnum )
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoPermissionHistory Current
			{
				get 
				{
					object tempObject = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items, and Current returns the
					// Value, so MoveNext must have returned true first.
					return ( SsoPermissionHistory )((DictionaryEntry)tempObject).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
