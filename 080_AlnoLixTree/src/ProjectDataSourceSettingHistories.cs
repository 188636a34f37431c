/*
 * Keeps the history entries of a project data source setting, keyed by stamp version and loaded
 * once from the root's data layer. Init records the root and parent, and loading runs only while
 * the collection is empty. The loader queries history IDs by the parent's object type and
 * upper-case identification, builds each entry through the factory and stamps it from its row. The
 * lookups by position, stamp time and version scan the entries in dictionary enumeration order.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	public class ProjectDataSourceSettingHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ProjectDataSourceSettingHistories()
		{
			m_diction = this;
		}

		/// <summary>
		/// Tests the key exactly as given, as a boxed long, against the StampVersion keys stored by
		/// AddMemberToCollection.
		/// </summary>
		public bool Contains( long key )
		{
			return m_diction.Contains( key );
		}

		/// <summary>
		/// Empty on purpose for this type and hides the DictionaryBase method, so existing history
		/// entries stay after a call.
		/// </summary>
		public void Clear()
		{}
		/// <summary>
		/// Passing null for Parent keeps the previously set parent; the first call needs a non-null
		/// one, because loading reads m_Parent.
		/// </summary>
		public void Init( Root root , DataObjectBase Parent )
		{
			m_Root = root;
			if ( Parent != null )
				m_Parent = Parent;
			InitializeCollection();
		}
		/// <summary>
		/// The emptiness test makes loading happen at most once while entries exist, and it returns
		/// whether a load ran.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if ( this.Count == 0 )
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
				// Each returned row identifies one history stamp of the parent, which is then
				// created and stamped one by one.
				DataTable dt = m_Root.Data.SelectHistoryIDs( this.m_Parent.ObjectType() , m_Parent.Identification().ToString().ToUpper()  );
				ProjectDataSourceSettingHistory obj = null ;
				foreach ( DataRow dr in dt.Rows )
				{	
					obj = CreateMember( dr )  ;
					if ( obj != null )
						AddMemberToCollection( obj );
				}
			}
			catch ( Exception ex )
			{
				throw ex;
			}
		}
		
		/// <summary>
		/// Keyed by StampVersion; a repeated version throws from the dictionary's Add and stops the
		/// load midway.
		/// </summary>
		internal void AddMemberToCollection( ProjectDataSourceSettingHistory Obj)
		{
			m_diction.Add( Obj.StampVersion , Obj );
		}
		/// <summary>
		/// Linear walk from position -1 upward, so index 0 is the first enumerated entry; past the
		/// end, null is returned.
		/// </summary>
		public ProjectDataSourceSettingHistory this[int index]
		{
			get
			{
				int pos = -1;
				ProjectDataSourceSettingHistory obj = null;
				ProjectDataSourceSettingHistoriesEnumerator enm = GetEnumerator();
				while ( enm.MoveNext() )
				{
					pos++;
					obj = enm.Current;
					if ( pos == index )
						return obj;
				}
				return null;
			}
		}
		private ProjectDataSourceSettingHistoriesEnumerator GetEnumerator()
		{
			return new ProjectDataSourceSettingHistoriesEnumerator( base.GetEnumerator() );
		}

		public ProjectDataSourceSettingHistory this[ DateTime Index]
		{
			get
			{
				return this.TimeStamp( Index );
			}
		}
		/// <summary>
		/// Skips null values and returns the first entry whose StampTime equals the argument
		/// exactly, otherwise null.
		/// </summary>
		private ProjectDataSourceSettingHistory TimeStamp( DateTime TimeStamp)
		{
			ProjectDataSourceSettingHistory obj = null;
			ProjectDataSourceSettingHistoriesEnumerator enm = GetEnumerator();
			while ( enm.MoveNext() )
			{
				obj = enm.Current;
				if ( obj != null )
				{
					if ( obj.StampTime.Equals( TimeStamp ) )
						return obj;
				}
			}
			return null;
		}

		/// <summary>
		/// Unlike the time lookup, this does not skip null entries before reading StampVersion.
		/// </summary>
		public ProjectDataSourceSettingHistory GetHistoryByVersion( int Version )
		{
			ProjectDataSourceSettingHistory obj = null;
			ProjectDataSourceSettingHistoriesEnumerator enm = GetEnumerator();
			while ( enm.MoveNext() )
			{
				obj = enm.Current;
				if ( obj.StampVersion == Version )
					return obj;
			}
			return null;
		}


		/// <summary>
		/// Creates the history through the root's factory for this parent, then fills its stamp
		/// from the row when the factory returned one.
		/// </summary>
		protected internal ProjectDataSourceSettingHistory CreateMember( DataRow dr )
		{
			ProjectDataSourceSettingHistory obj = m_Root.Factory.CreateProjectDataSourceSettingHistory( m_Root , m_Parent ) ;
			if ( obj != null )
				obj.RefreshStamp( dr );
			return obj;
		}

		/// <summary>
		/// Wraps the dictionary enumerator so callers get typed history values instead of
		/// DictionaryEntry items.
		/// </summary>
		public class ProjectDataSourceSettingHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
		
			public ProjectDataSourceSettingHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			public ProjectDataSourceSettingHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ProjectDataSourceSettingHistory)((DictionaryEntry)obj).Value;
				}
			}
		
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
