/*
 * Keeps the history entries of one parent data object, keyed by their stamp version. Init stores
 * the root and parent and loads entries only while the dictionary is empty. Loading asks the
 * root's data layer for history IDs by the parent's object type and upper-case ID, and each row
 * becomes a history object through the factory and RefreshStamp. The lookups by position, stamp
 * time and version all walk the dictionary linearly through the typed enumerator.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	public class ModelSetStepHistories : DictionaryBase
	{
		/// <summary>
		/// Points at this object itself, so Add and Contains go through DictionaryBase's
		/// IDictionary implementation.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ModelSetStepHistories()
		{
			m_diction = this;
		}

		public bool Contains( long key )
		{
			return m_diction.Contains( key );
		}

		/// <summary>
		/// The body is empty and hides DictionaryBase.Clear, so calling Clear on this type leaves
		/// all entries in place.
		/// </summary>
		public void Clear()
		{}
		public void Init( Root root , DataObjectBase Parent )
		{
			m_Root = root;
			// A null Parent keeps any parent set earlier, but a first Init with null leaves
			// m_Parent null, and GetMembers then fails on it.
			if ( Parent != null )
				m_Parent = Parent;
			InitializeCollection();
		}
		/// <summary>
		/// Loads only while the dictionary is empty, so calling Init again does not reload or
		/// duplicate entries; it returns true when a load was attempted.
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
				// The parent's GUID is passed upper-case, for example 0A1B... rather than 0a1b...,
				// matching how other queries in this code format IDs.
				DataTable dt = m_Root.Data.SelectHistoryIDs( this.m_Parent.ObjectType() , m_Parent.Identification().ToString().ToUpper()  );
				ModelSetStepHistory obj = null ;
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
		/// The key is StampVersion, so two rows with the same version make Add throw
		/// ArgumentException.
		/// </summary>
		internal void AddMemberToCollection( ModelSetStepHistory Obj)
		{
			m_diction.Add( Obj.StampVersion , Obj );
		}
		/// <summary>
		/// Counts positions in dictionary enumeration order, which is not version order; an index
		/// out of range, including a negative one, returns null.
		/// </summary>
		public ModelSetStepHistory this[int index]
		{
			get
			{
				int pos = -1;
				ModelSetStepHistory obj = null;
				ModelSetStepHistoriesEnumerator enm = GetEnumerator();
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
		private ModelSetStepHistoriesEnumerator GetEnumerator()
		{
			return new ModelSetStepHistoriesEnumerator( base.GetEnumerator() );
		}

		public ModelSetStepHistory this[ DateTime Index]
		{
			get
			{
				return this.TimeStamp( Index );
			}
		}
		/// <summary>
		/// Needs an exact DateTime match through Equals, ticks included; the first match in
		/// enumeration order is returned, or null if none matches.
		/// </summary>
		private ModelSetStepHistory TimeStamp( DateTime TimeStamp)
		{
			ModelSetStepHistory obj = null;
			ModelSetStepHistoriesEnumerator enm = GetEnumerator();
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
		/// Compares each entry's StampVersion with Version and returns the first equal one, or null
		/// when none matches.
		/// </summary>
		public ModelSetStepHistory GetHistoryByVersion( int Version )
		{
			ModelSetStepHistory obj = null;
			ModelSetStepHistoriesEnumerator enm = GetEnumerator();
			while ( enm.MoveNext() )
			{
				obj = enm.Current;
				if ( obj.StampVersion == Version )
					return obj;
			}
			return null;
		}


		/// <summary>
		/// The factory may return null, and the null check above the caller's add skips such rows.
		/// </summary>
		protected internal ModelSetStepHistory CreateMember( DataRow dr )
		{
			ModelSetStepHistory obj = m_Root.Factory.CreateModelSetStepHistory( m_Root , m_Parent ) ;
			if ( obj != null )
				obj.RefreshStamp( dr );
			return obj;
		}

		public class ModelSetStepHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
		
			public ModelSetStepHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			public ModelSetStepHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Each base item is a DictionaryEntry from the dictionary, and its Value is
					// cast to the history type.
					return (ModelSetStepHistory)((DictionaryEntry)obj).Value;
				}
			}
		
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
