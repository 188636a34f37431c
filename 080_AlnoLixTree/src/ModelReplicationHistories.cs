/*
 * Keeps the history versions of a single parent object in a DictionaryBase, keyed by StampVersion,
 * with the same structure as ModelDocumentationExcelHistories. Calling Init sets the root and
 * parent and, if the collection is still empty, fills it from Root.Data.SelectHistoryIDs using the
 * parent's object type and upper-case ID. Each returned row becomes a ModelReplicationHistory
 * through the factory and RefreshStamp. Position, time and version lookups walk the enumerator, so
 * they are linear in the number of versions.
 */
using System;
using System.Collections;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ModelReplicationHistories.
	/// </summary>
	public class ModelReplicationHistories:DictionaryBase
	{	
		#region Properties
		public class ModelReplicationHistoriesEnumerator
		{
			private IEnumerator baseEnumerator; 
			public ModelReplicationHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelReplicationHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ModelReplicationHistory)((DictionaryEntry)obj).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		#region construction/destruction
		internal ModelReplicationHistories():base()
		{
			// Storing this as m_diction makes every Add and Contains go through DictionaryBase's
			// inner storage.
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
		/// This empty method hides the base Clear, so existing versions stay in the collection.
		/// </summary>
		public new void Clear()
		{
		}
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// Passing a null Parent keeps the previously stored parent. Loading happens only while
			// the collection is empty.
			if (Parent!=null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		protected virtual bool InitializeCollection()
		{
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
				// Uses the root and parent stored by Init, so calling this before Init fails;
				// exceptions are rethrown to the caller.
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ModelReplicationHistory obj;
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
		internal void AddMemberToCollection(ModelReplicationHistory Obj)
		{
			// A duplicate StampVersion already in the dictionary makes Add throw
			// ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		/// <summary>
		/// returns a Histroy object by its index in the collection.
		/// </summary>
		public ModelReplicationHistory this [int index]
		{
			get
			{
				// Position is the count of entries yielded by the hashtable enumerator, not the
				// version number. For example, index 0 is whichever entry enumerates first.
				int i=-1;
				ModelReplicationHistory member = null;
				ModelReplicationHistories.ModelReplicationHistoriesEnumerator e = GetEnumerator();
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
		private ModelReplicationHistories.ModelReplicationHistoriesEnumerator GetEnumerator()
		{
			return new ModelReplicationHistories.ModelReplicationHistoriesEnumerator(base.GetEnumerator());
		}
		public ModelReplicationHistory this [DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		private ModelReplicationHistory TimeStamp(DateTime TimeStamp)
		{
			// Returns the first history whose StampTime equals the argument exactly, or null.
			ModelReplicationHistory member = null;
			ModelReplicationHistories.ModelReplicationHistoriesEnumerator e = GetEnumerator();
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
		public ModelReplicationHistory GetHistoryByVersion(int Version)
		{
			// Finds a version by scanning rather than by key, and gives null when no history
			// carries that version.
			ModelReplicationHistory member = null;
			ModelReplicationHistories.ModelReplicationHistoriesEnumerator e = GetEnumerator();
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
		protected internal ModelReplicationHistory CreateMember(System.Data.DataRow dr)
		{
			// Each new history gets the stored root and parent from the factory, and its stamp
			// values from the row.
			ModelReplicationHistory obj = m_Root.Factory.CreateModelReplicationHistory(m_Root, m_Parent);
			if (obj!=null)
			{
				obj.RefreshStamp(dr);
			} 
			return obj;
		}
		#endregion
	}
}
