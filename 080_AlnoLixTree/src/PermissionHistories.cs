using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is the generated code based class representing a collection of PermissionHistory
	/// items. This code is based upon the code generation framework provided
	/// with the NObjects .NET Object/Relational mapping framework available at 
	/// http://www.nobjects.com/ 
	/// 
	/// The code generated is customized to all the object container and ownership 
	/// rules you defined in the DataWiz schema and it is highly strongly typed.
	/// 
	/// You cannot (and should not) directly create instances of this class. You 
	/// can only get instances of this class by accessing the appropriate properties 
	/// of the DataWiz business objects PermissionHistory.
	/// 
	/// You have to enable 'Lazy Loading' for this property to get exported. Click 'Help' for 
	/// more detailed information 
	/// (<see href="ms-help://DataWiz.NET/BaseClasses/PermissionHistory.htm#Lazy_Loading_link">Help</see>). 
	/// </summary>
	public class PermissionHistories : DictionaryBase
	{
		//private members
		private IDictionary m_diction;
		/// <summary>
		/// Set only through Init; GetMembers reads it, so the collection must be initialised before
		/// any lookup.
		/// </summary>
		private Root m_Root;
		private DataObjectBase m_Parent;

		// constructor -> should not be used to create instances from outside
		internal PermissionHistories()
		{
			// Keeps typed access to the dictionary that DictionaryBase exposes through its
			// explicit IDictionary interface.
			m_diction = this;
		}

		/// <summary>
		/// Use this method to check for existence of 
		/// an item in this collection before inserting a new member.
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// This hides DictionaryBase.Clear with an empty body, so calling it on this type leaves
		/// every entry in place.
		/// </summary>
		public void Clear()
		{
		}

		public class PermissionHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public PermissionHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public PermissionHistory Current
			{
				get
				{
					// DictionaryBase enumerates DictionaryEntry pairs, so the value is taken out
					// of the pair and cast to the item type.
					DictionaryEntry entry = (DictionaryEntry) baseEnumerator.Current;
					return (PermissionHistory) entry.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		//Initializer
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;			
			// A null Parent leaves any earlier parent in place, and GetMembers then dereferences
			// m_Parent, so a first Init with null fails.
			if ( Parent != null ) 
			{
				m_Parent = Parent ;
			}
			InitializeCollection();				
		}

		protected virtual bool InitializeCollection()
		{
			// Loading happens only while the collection is empty, so a second Init does not reload
			// or duplicate rows.
			if (Count == 0)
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
				// The parent identification is upper-cased to match the form in which the data
				// layer compares ids.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					PermissionHistory member = CreateMember(dr);
					if (member!=null) AddMemberToCollection(member);
				}
			}
			catch(Exception e)
			{
				// Rethrowing with "throw e" resets the stack trace to this line.
				throw e;
			}			
		}

		internal void AddMemberToCollection(PermissionHistory Obj)
		{
				// Entries are keyed by StampVersion, so two rows with the same version make Add
				// throw ArgumentException.
				m_diction.Add(Obj.StampVersion, Obj);
		}

		//conventional indexer for accessing by index number within the collection
		public PermissionHistory this[int index]
		{
			get
			{
				// Starts at -1 so the first item gets index 0; an index out of range returns null,
				// and each call walks from the start.
				int count = -1;
				PermissionHistory o = null;
				PermissionHistoriesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					count++;
					o = enumerator.Current;
					if (count == index)
					{
						return o;
					}
				}				
		
				return null;			
			}
		}

		private PermissionHistoriesEnumerator GetEnumerator()
		{
			return (new PermissionHistoriesEnumerator(((IEnumerable) this).GetEnumerator()));
		}

		public PermissionHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		private PermissionHistory TimeStamp(DateTime TimeStamp)
		{
			PermissionHistory o = null;
			PermissionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				o = enumerator.Current;
				if (o != null)
				{					
					// Requires an exact DateTime match, ticks included; the nearest stamp is never
					// returned.
					if( o.StampTime.Equals(TimeStamp) )
					{						
						return o ;
					}
				}
			}
			
			return null;
		}

		public PermissionHistory GetHistoryByVersion(int Version)
		{			
			PermissionHistory o = null;
			PermissionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				o = enumerator.Current;
				// Unlike TimeStamp this does not skip null entries before reading StampVersion.
				if( o.StampVersion == Version )
				{						
					return o ;
				}
			}		
			return null;
		}

		/// <summary>
		/// creates a new instance of PermissionHistory and fills its stamp
		/// from the given data row.
		/// </summary>
		/// <returns>The newly created PermissionHistory object.
		/// </returns>
		protected internal PermissionHistory CreateMember(DataRow dr)
		{
			PermissionHistory o = m_Root.Factory.CreatePermissionHistory(m_Root, m_Parent);
			if (o != null)
			{
				// Only the stamp fields are filled from the row; the rest of the history member is
				// left unloaded.
				o.RefreshStamp (dr);
			}
			return o;
		}		
	}
}
