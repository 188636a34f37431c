/*
 * Holds the history versions of one parent object in a DictionaryBase, keyed by each history's
 * StampVersion. Init records the root and parent, then loads only if the dictionary is empty.
 * Loading asks Root.Data.SelectHistoryIDs for rows matching the parent's object type and
 * upper-cased ID, and turns each row into a history object through the factory and RefreshStamp.
 * Lookups by position, stamp time or version scan the entries in enumeration order. Init must run
 * before any lookup, because GetMembers and CreateMember read the fields it sets.
 */
using System;
using System.Collections;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ModelDocumentationExcelHistories.
	/// </summary>
	public class ModelDocumentationExcelHistories:DictionaryBase
	{	
		#region Properties
		public class ModelDocumentationExcelHistoriesEnumerator
		{
			private IEnumerator baseEnumerator; 
			public ModelDocumentationExcelHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelDocumentationExcelHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ModelDocumentationExcelHistory)((DictionaryEntry)obj).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		#region construction/destruction
		internal ModelDocumentationExcelHistories():base()
		{
			// m_diction refers to this instance's own IDictionary implementation, so Add and
			// Contains act on DictionaryBase's storage.
			m_diction = this;
		}
		#endregion

		#region Attributes

		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#endregion
		#region Methods
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}
		/// <summary>
		/// Hides DictionaryBase.Clear, so calling Clear through this type leaves every entry in
		/// place.
		/// </summary>
		public new void Clear()
		{
		}
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps any earlier m_Parent, and a collection that already holds
			// entries is not reloaded by a second Init.
			if (Parent!=null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		protected virtual bool InitializeCollection()
		{
			// Returns true when it loaded members, and false when entries were already present.
			if(base.Count==0) 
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
				// m_Root and m_Parent must be set by Init first; any failure while loading
				// propagates to the caller of Init.
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ModelDocumentationExcelHistory obj;
				foreach(System.Data.DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}
		internal void AddMemberToCollection(ModelDocumentationExcelHistory Obj)
		{
			// The history's StampVersion is the key, so two rows with the same version make the
			// dictionary Add throw ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		/// <summary>
		/// returns a Histroy object by its index in the collection.
		/// </summary>
		public ModelDocumentationExcelHistory this [int index]
		{
			get
			{
				// Counts entries in hashtable enumeration order, which need not match version
				// order; an index past the end returns null.
				int i=-1;
				ModelDocumentationExcelHistory member = null;
				ModelDocumentationExcelHistories.ModelDocumentationExcelHistoriesEnumerator e = GetEnumerator();
				while(e.MoveNext())
				{
					i++;
					member = e.Current;
					if (i==index)
					{
						return member;
					}
				}
				return null;
			}
		}
		private ModelDocumentationExcelHistories.ModelDocumentationExcelHistoriesEnumerator GetEnumerator()
		{
			return new ModelDocumentationExcelHistories.ModelDocumentationExcelHistoriesEnumerator(base.GetEnumerator());
		}
		public ModelDocumentationExcelHistory this [DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		/// <summary>
		/// Needs an exact DateTime match, down to the tick, and returns the first entry that
		/// matches.
		/// </summary>
		private ModelDocumentationExcelHistory TimeStamp(DateTime TimeStamp)
		{
			ModelDocumentationExcelHistory member = null;
			ModelDocumentationExcelHistories.ModelDocumentationExcelHistoriesEnumerator e = GetEnumerator();
			while(e.MoveNext())
			{
				member = e.Current;
				if (member != null)
				{
					if (member.StampTime.Equals(TimeStamp))
					{
						return member;
					}
				}
			}
			return null;
		}
		public ModelDocumentationExcelHistory GetHistoryByVersion(int Version)
		{
			// Scans the entries instead of using the version key, and returns null if no entry has
			// that version.
			ModelDocumentationExcelHistory member = null;
			ModelDocumentationExcelHistories.ModelDocumentationExcelHistoriesEnumerator e = GetEnumerator();
			while(e.MoveNext())
			{
				member = e.Current;
				if (member.StampVersion == Version)
				{
					return member;
				}
			}
			return null;
		}
		protected internal ModelDocumentationExcelHistory CreateMember(System.Data.DataRow dr)
		{
			// The factory gets the root and parent, and RefreshStamp then fills the stamp fields,
			// such as version and time, from the row.
			ModelDocumentationExcelHistory obj = m_Root.Factory.CreateModelDocumentationExcelHistory(m_Root, m_Parent);
			if (obj!=null)
			{
				obj.RefreshStamp(dr);
			} 
			return obj;
		}
		#endregion
	}
}
