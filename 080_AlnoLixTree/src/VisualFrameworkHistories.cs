/*
 * Holds the history stamps of one parent data object, keyed by stamp version in the hashtable that
 * DictionaryBase provides. Init stores the root and parent and loads the entries once: a query by
 * parent type and ID returns rows, and each row becomes a history object through the factory.
 * Entries can then be found by position, by exact stamp time or by version.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI;

using ServerLibrary = AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>Provides methods and properties for managing VisualFrameworkHistorys.</summary>
	public class VisualFrameworkHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#region Constructors and Destructors

		internal VisualFrameworkHistories()
		{
			// DictionaryBase implements IDictionary, so this field is that dictionary view of the
			// inner hashtable, and adding through it runs the base class's insert steps.
			m_diction = this;
		}		
		#endregion
		#region Public Methods
		/// <summary>Checks if a VisualFrameworkHistory exists with the key for this collection.</summary>
		public bool Contains(long key)
		{
			// The range test comes before the int cast, so a long beyond int, such as 5000000000,
			// returns false instead of wrapping to another key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}

		#endregion
		#region Constructors
		/// <summary>Initializes the VisualFrameworkHistory collection.</summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps any parent set earlier, and the load below uses m_Parent.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		#endregion
		#region Protected/Internal Methods
		/// <summary>When overriden allows you to add sub child items to this collection.</summary>
		protected virtual bool InitializeCollection()
		{
			// Members are loaded only into an empty collection; the return value tells whether a
			// load ran.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		private void GetMembers()
		{
			try {
				// The parent's ID is uppercased as a string before the query.
				DataTable dt = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				VisualFrameworkHistory obj;
				foreach (DataRow dr in dt.Rows)
				{
					obj = this.CreateMember(dr);
					if(obj != null)
						AddMemberToCollection(obj);
				}
			}catch(Exception e)
			{
				throw e;
			}
		}
		/// <summary>Adds a VisualFrameworkHistory to this Collection.</summary>
		internal void AddMemberToCollection(VisualFrameworkHistory Obj)
		{
			// Keys are stamp versions, so two rows with the same version make Add throw an
			// ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion
		#region Public Access Properties and Indexers
		/// <summary>Accesses a VisualFrameworkHistory via the VisualFrameworkHistories collection</summary>
		public VisualFrameworkHistory this[int index]
		{
			get
			{
				int i = -1;
				VisualFrameworkHistory obj = null;
				// Position follows hashtable enumeration order, which is not sorted, so index 0 is
				// not necessarily the lowest version.
				VisualFrameworkHistoriesEnumerator myEnum = GetEnumerator();
				while(myEnum.MoveNext())
				{
					i++;
					obj = myEnum.Current;
					if (i == index)
						return obj;
				}
				return null;
			}
		}
		public class VisualFrameworkHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			public VisualFrameworkHistoriesEnumerator (IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary><span class="XMLDocType">VisualFrameworkHistory</span> 
			///<p>This property has the Current value and returns the current attribute value of the Current member.</p></summary>
			public VisualFrameworkHistory Current
			{
				get {
					object current = baseEnumerator.Current;
					return (VisualFrameworkHistory)((DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		private VisualFrameworkHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkHistoriesEnumerator(m_diction.GetEnumerator());
		}
		/// <summary>Accesses a VisualFrameworkHistory via the  collection</summary>
		public VisualFrameworkHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		#region TimeStamp
		private VisualFrameworkHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkHistory obj = null;
			VisualFrameworkHistoriesEnumerator GenEnum = GetEnumerator();
			while(GenEnum.MoveNext())
			{
				obj = GenEnum.Current;
				if (obj != null)
					if(obj.StampTime.Equals(TimeStamp))
						return obj;
			}
			return null;		
		}
		#endregion
		/// <summary>Accesses a VisualFrameworkHistory via the VisualFrameworkHistories  based on the Version.</summary>
		public VisualFrameworkHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkHistory obj = null;
			VisualFrameworkHistoriesEnumerator myEnum = GetEnumerator();
			while(myEnum.MoveNext())
			{
				obj = myEnum.Current;
				// This scans every entry rather than using the version as a key for lookup.
				if(obj.StampVersion == Version)
					return obj;	
			}
			return null;
		}
		#endregion

		#region internal methods

		protected internal VisualFrameworkHistory CreateMember(DataRow dr)
		{
			VisualFrameworkHistory obj = m_Root.Factory.CreateVisualFrameworkHistory(m_Root, m_Parent);
			// Each history object is filled only from the stamp data in the row.
			if (obj != null)
				obj.RefreshStamp(dr);
			return obj;
		}
		#endregion
	}
}
