/*
 * Collects the stamped history versions of one parent object as SsoPropertyDefinitionSetHistory
 * entries, keyed by StampVersion. Init records the root and parent and fills the collection from
 * Root.Data.SelectHistoryIDs only while it is empty, creating each entry through the factory and
 * RefreshStamp. Lookups by position, exact stamp time and version number all walk the entries
 * linearly and return null when nothing matches.
 */
using System;
using System.Collections;
using System.Data;
namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for SsoPropertyDefinitionSetHistories.
	/// </summary>
	public class SsoPropertyDefinitionSetHistories: System.Collections.DictionaryBase
	{

		// reference structure
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		
				
		// constructor
		internal SsoPropertyDefinitionSetHistories ()
		{
			// Storing this as IDictionary routes every Add and Contains through DictionaryBase's
			// IDictionary implementation.
			this.m_diction = this;
		}

		
		// internal enumerator
		public class SsoPropertyDefinitionSetHistoriesEnumerator 
		{
			private IEnumerator baseEnumerator;
			//constructor
			public  SsoPropertyDefinitionSetHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			// do move next
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			// return current item
			public SsoPropertyDefinitionSetHistory Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					return (SsoPropertyDefinitionSetHistory) ((DictionaryEntry) current).Value;
				}
			}
			// reset enumerator
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}
		public bool Contains(long key)
		{
			// Keys outside the int range are rejected before the cast. Otherwise a long such as
			// 4294967298 would truncate to 2 and could report version 2 as present.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		public void Clear()
		{
		}
		// do some initializations
		public void Init(Root root,DataObjectBase Parent)
		{
			this.m_Root = root;
			// Passing a null Parent leaves the previously stored parent in place.
			if ( Parent != null )
			{
				this.m_Parent = Parent;
			}
						
			this.InitializeCollection();
		}
		// populate collection from database
		virtual protected bool InitializeCollection()
		{
			// Only an empty collection is loaded, so a second Init call neither reloads nor
			// duplicates. Returns true when a load happened.
			if (this.Count == 0) 
			{
				this.GetMembers();
				return true;
			}
			return false;
		}
		// populate collection from datbase
		private void GetMembers()
		{
			try
			{								
				// The parent's id is passed as an upper-cased string together with its object
				// type.
				DataTable dt = this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(),this.m_Parent.Identification().ToString().ToUpper());
				SsoPropertyDefinitionSetHistory tmpObj;
				foreach (DataRow dr in dt.Rows )
				{
					tmpObj = this.CreateMember(dr);
					if ( tmpObj != null )
					{
						this.AddMemberToCollection(tmpObj);
					}
				}
			}
			catch(Exception e)
			{
				throw e;
			}
		}	
		// Add a new item to collection
		internal void AddMemberToCollection(SsoPropertyDefinitionSetHistory Obj)
		{
			// StampVersion is the key, so a repeated version from the query makes Add throw
			// ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		// to get item by index
		public SsoPropertyDefinitionSetHistory this[int index] 
		{
			get 
			{
				// Counts through the dictionary's enumeration order, which does not follow version
				// order. A negative or too large index yields null.
				int i = -1;
				SsoPropertyDefinitionSetHistory obj;
				SsoPropertyDefinitionSetHistoriesEnumerator enumerator = this.GetEnumerator();
				while (enumerator.MoveNext())
				{
					i = i + 1;
					obj = enumerator.Current;
					if ( i == index )
					{
						return obj;
					}
				}
				return null;				
			}
		}
		// to get enumerator
		private SsoPropertyDefinitionSetHistoriesEnumerator GetEnumerator()
		{
			return new SsoPropertyDefinitionSetHistoriesEnumerator(base.GetEnumerator());
		}
		// return item by datetime
		public SsoPropertyDefinitionSetHistory this[DateTime Index] 
		{
			get 
			{
				return this.TimeStamp(Index);
			}
		}
		// return item by date time
		private SsoPropertyDefinitionSetHistory TimeStamp(DateTime TimeStamp) 
		{
			SsoPropertyDefinitionSetHistory obj = null;
			SsoPropertyDefinitionSetHistoriesEnumerator enumerator = this.GetEnumerator();

			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if ( obj != null )
				{
					// Needs an exact DateTime match down to the tick. The first matching entry is
					// returned.
					if ( obj.StampTime.Equals(TimeStamp) )
					{
						return obj;
					}				
				}			
			}
			
			return null;
		}
		/// <summary>
		/// Returns the StampObject assigned to the specified version number.
		/// </summary>
		/// <param name="Version">The version number</param>
		public SsoPropertyDefinitionSetHistory GetHistoryByVersion(int Version)
		{
			SsoPropertyDefinitionSetHistory obj = null;
			SsoPropertyDefinitionSetHistoriesEnumerator enumerator = this.GetEnumerator();

			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if ( obj.StampVersion == Version )
				{
					return obj;
				}
			}
			
			return null;
		}
		protected internal SsoPropertyDefinitionSetHistory CreateMember(System.Data.DataRow dr)
		{
			// Uses the root and parent stored by Init, and then RefreshStamp fills the new entry
			// from the row.
			SsoPropertyDefinitionSetHistory obj = this.m_Root.Factory.CreateSsoPropertyDefinitionSetHistory(this.m_Root,this.m_Parent);
			if ( obj != null )
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}		
	}
}
