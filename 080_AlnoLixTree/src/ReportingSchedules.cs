/*
 * Keeps the ReportingSchedule members of a parent object, keyed by Guid, with access by key, by
 * position, or by a typed enumerator. Every read path runs CheckTimeStamp and OnAccess before it
 * touches the members. CreateMember turns a query row into a schedule through the root's factory,
 * and Add creates a new schedule and takes its two owner IDs from the parent. RummageTrashcan
 * returns the deleted members as a separate collection.
 */
using System;
using System.Collections;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools.ErrorManagement;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;
using AlnoLix.ServerAPI.PropertyModel;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree
{
	public class ReportingSchedules : DataCollectionBase
	{

		protected internal ReportingSchedules( DataObjectBase Parent, bool ReadOnly ): base( Parent, ReadOnly )
		{
		}

		/// <summary>
		/// A missing key either throws or returns null, depending on the root's
		/// IndexerThrowsException setting.
		/// </summary>
		public ReportingSchedule this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				object Object = m_diction[key];

				if( Object == null && Root().IndexerThrowsException )
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key ); // The object does not exist or it is not accessible
				}

				return (ReportingSchedule)( Object );
			}
		}
		/// <summary>
		/// Without an order list, the members are counted through the enumerator, and an index that
		/// is out of range gives null.
		/// </summary>
		public ReportingSchedule this[int Index]
		{
			get
			{
				int i = -1;
				ReportingSchedule member;
				if( m_orderlist == null )
				{
					ReportingSchedules.ReportingSchedulesEnumerator enm = GetEnumerator();
					while( enm.MoveNext() )
					{
						i++;
						member = enm.Current;
						if( i == Index )
						{
							return( member );
						}
					}
				}
				else
				{
					// An index past the known order makes every dictionary member that is missing
					// from the list get appended at the end. For example, with 2 ordered IDs and 3
					// members, Index 2 appends the third ID under key 2 and returns it.
					if( Index >= m_orderlist.Count )
					{
						foreach( DictionaryEntry de in m_diction )
						{
							DataObjectBase baseObject = (DataObjectBase) ( de.Value );
							System.Guid ident = baseObject.Identification();
							if( !m_orderlist.ContainsValue( ident ) )
							{
								m_orderlist.Add( m_orderlist.Count, baseObject.Identification() );
							}
						}
					}

					if( Index < m_orderlist.Count )
					{
						System.Guid id = m_orderlist[Index];
						// The Guid indexer is reused, so the timestamp and access checks and the
						// missing-key rule apply here as well.
						return( this[id] );
					}
				}

				return null;
			}
		}
		public ReportingSchedules.ReportingSchedulesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();

			return( new ReportingSchedules.ReportingSchedulesEnumerator( base.GetEnumerator() ) );
		}
		public class ReportingSchedulesEnumerator
		{
			IEnumerator baseEnumerator;

			public ReportingSchedulesEnumerator( IEnumerator baseEnum )
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{ 
				return baseEnumerator.MoveNext();
			}

			public ReportingSchedule Current
			{
				get
				{
					object Current = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items, so the schedule is taken
					// from Value.
					return ( (ReportingSchedule)( ((System.Collections.DictionaryEntry)(Current)).Value ) );
				}
			}

			public void Reset() 
			{ 
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// The result is a new read-only, parentless collection marked as trash that shares this
		/// root and where clause.
		/// </summary>
		public ReportingSchedules RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			ReportingSchedules Collection = new ReportingSchedules(null, true);
			Collection.m_isTrash = true;
			Collection.Root( Root() );
			Collection.m_WhereClause = m_WhereClause;

			ReportingSchedule member;
			foreach( object key in m_trashcan )
			{
				member = (ReportingSchedule)( ((DictionaryEntry)( key )).Value );
				
				if( member != null )
				{
					Collection.m_diction.Add( member.Identification(), member );
				}
			}

			// When the in-memory trashcan is empty, the trash is read from the database and the
			// results are cached back into m_trashcan. Any exception there is logged and
			// swallowed, and if nothing is found the method returns null.
			if( Collection.Count == 0 )
			{
				try
				{
					Collection.Refresh(true);
					foreach( DataObjectBase obj in Collection )
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch( Exception exc )
				{
					AlnoLix.Tools.Log.LOG.WriteError( exc );
				}
			}
			

			if( Collection.Count == 0 )
			{
				return null;
			}
			else
			{
				return( Collection );
			}
		}
		public override string ObjectType()
		{
			return "ReportingSchedule";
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
		internal DataObjectBase Parent
		{
			get
			{
				return m_Parent;
			}
		}

		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			System.Guid ID = new System.Guid( dr[IdentificationColumn()].ToString() );
			
			ReportingSchedule NewMemObj = Root().Factory.CreateReportingSchedule( ID, this, IsReadOnly );


			// The row is applied only to an object that is not yet valid and not checked out, so
			// local edits to a checked-out schedule are not overwritten.
			if( NewMemObj != null && NewMemObj.IsValid == false && NewMemObj.IsCheckedout == false )
			{
				NewMemObj.Refresh( dr );
			}
			
			try
			{
				EObjectStatus objStatus = (EObjectStatus) Convert.ToInt32( dr["StampStatus"] );
				NewMemObj.InitStatus( objStatus, false );
				NewMemObj.PostInitialize();
			}
			catch(Exception)
			{
				// This goes here for compatibility with old versions only
			}
			
			return NewMemObj;
		}
		public ReportingSchedule Add()
		{
			System.Guid ID = System.Guid.NewGuid();

			return( Add( ID ) );
		}
		/// <summary>
		/// On a read-only collection this throws before anything is created.
		/// </summary>
		public ReportingSchedule Add( System.Guid id )
		{
			OnAccess();
			ReportingSchedule child = null;

			if( !IsReadOnly )
			{
				ReportingSchedule newMemObj = Root().Factory.CreateReportingSchedule( id, this, IsReadOnly );
				if( newMemObj != null )
				{
					newMemObj.InitStatus(EObjectStatus.New, true);
					// When the parent is itself a schedule, both owner IDs are copied from it.
					// Otherwise both IDReporting and IDReportingBook are set to the parent's own
					// identifier.
					if(newMemObj.GetType() == m_Parent.GetType())
						newMemObj.IDReporting = ((ReportingSchedule)m_Parent).IDReporting;
					else
						newMemObj.IDReporting = m_Parent.Identification();
					if(newMemObj.GetType() == m_Parent.GetType())
						newMemObj.IDReportingBook = ((ReportingSchedule)m_Parent).IDReportingBook;
					else
						newMemObj.IDReportingBook = m_Parent.Identification();
				
					newMemObj.PostInitialize();
				
					// The member is added to the collection only after PostInitialize, and a null
					// from the factory makes Add return null.
					AddMemberToCollection( newMemObj );
					child = newMemObj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException( ObjectType() );
			}

			return( child );
		}

	}
}
