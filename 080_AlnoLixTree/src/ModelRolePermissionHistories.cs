/*
 * Holds the history entries of one parent object, keyed by each entry's StampVersion. Init stores
 * the root and parent, then fills the dictionary from the root's SelectHistoryIDs only while it is
 * still empty. Each row becomes an entry through the factory and RefreshStamp. Lookups by
 * position, by StampTime and by version scan the stored values in the hashtable's enumeration
 * order.
 */
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	/// <summary>
	/// 	ModelRolePermission History
	/// </summary>
	public class ModelRolePermissionHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		internal ModelRolePermissionHistories()
		{
			// m_diction refers to this same object, so Add and Contains go through
			// DictionaryBase's own dictionary and its inner hashtable.
			this.m_diction = this;
		}
		public bool Contains(long key)
		{
			// Keys outside the int range return false before the cast; for example, 2147483648
			// gives false instead of wrapping to a negative key.
			return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
		}

		public void Clear  ()
		{			
		}

		public void Init(Root root, DataObjectBase Parent)
		{
			this.m_Root = root;
			// A null Parent keeps any parent from an earlier Init.
			if (Parent != null)
			{
				this.m_Parent = Parent;
			}
			InitializeCollection();
		}

		virtual protected bool InitializeCollection()
		{
			// Loads only while empty, so a repeated Init adds nothing; within one load, two rows
			// with the same StampVersion would make the hashtable Add throw.
			if( this.Count == 0)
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
				// The parent's ID is passed as an upper-case string.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
			
				ModelRolePermissionHistory temp;
				foreach(DataRow dr in dt.Rows)
				{
					temp = CreateMember(dr);
					if(temp !=null)
					{
						AddMemberToCollection(temp);
					}
				}
			}
			catch(System.Exception ex) 
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(ModelRolePermissionHistory Obj)
		{
			this.m_diction.Add(Obj.StampVersion, Obj);
		}
			
		public ModelRolePermissionHistory this[int index] 
		{
			get 
			{
				// Counts through Values in hashtable order, which is not sorted by version; an
				// index past the end returns null.
				int counter = -1;
				ModelRolePermissionHistory returnValue = null;
				foreach ( ModelRolePermissionHistory t in m_diction.Values )
				{
					counter++;
					returnValue=t ;
					if (counter == index) 
					{
						return t;
					}
				}
				returnValue = null;
				return returnValue;
			}
		}
		private ModelRolePermissionHistoriesEnumerator GetEnumerator()
		{
			return new ModelRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}

		public ModelRolePermissionHistory this[System.DateTime Index] 
		{
			get 
			{
				return (this.TimeStamp(Index));
			}
		}

		/// <summary>
		/// Matches only on exact DateTime equality, including ticks; the first match in enumeration
		/// order wins.
		/// </summary>
		private ModelRolePermissionHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelRolePermissionHistory returnValue = null;
			foreach ( ModelRolePermissionHistory t in m_diction.Values )
			{
				returnValue=t ;
				if (returnValue != null) 
				{
					if (t.StampTime.Equals(TimeStamp)) 
					{
						return t;
					}
				}
			}
			returnValue = null;
			return returnValue;
			
		}

		public ModelRolePermissionHistory GetHistoryByVersion(int Version)
		{
			ModelRolePermissionHistory returnValue = null;
			foreach ( ModelRolePermissionHistory t in m_diction.Values )
			{
				returnValue=t ;
				if ( (returnValue).StampVersion ==Version ) 
				{
					return t;
				}
			}
			returnValue = null;
			return returnValue;
		}

		protected internal ModelRolePermissionHistory CreateMember(DataRow dr)
		{
			ModelRolePermissionHistory hObject = this.m_Root.Factory.CreateModelRolePermissionHistory(this.m_Root, this.m_Parent);
			if(hObject != null)
			{
				hObject.RefreshStamp(dr);
			}
			return hObject;			
		}



		
		public class ModelRolePermissionHistoriesEnumerator
		{
			IEnumerator baseEnumerator;
			public ModelRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			public ModelRolePermissionHistory Current
			{
				get
				{
					object obj;
					obj = this.baseEnumerator.Current;
					
					return (ModelRolePermissionHistory) (((DictionaryEntry)obj).Value);
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
