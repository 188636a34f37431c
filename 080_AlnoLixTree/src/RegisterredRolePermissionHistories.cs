/*
 * Keeps the history entries of one parent data object in a dictionary keyed by each entry's
 * StampVersion. Init stores the root and parent. While the collection is still empty, GetMembers
 * asks the root's data layer for history rows by the parent's object type and upper-cased
 * identification. Each row becomes an entry through the factory and RefreshStamp and is then
 * added. Lookups by position, by timestamp and by version all walk the same typed enumerator over
 * the dictionary entries.
 */
using System;
namespace AlnoLix.Tree
{

	/// <summary>
	/// Summary description for RegisterredRolePermissionHistories.
	/// </summary>
	public class RegisterredRolePermissionHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Constructor init the dictionnary
		/// </summary>
		internal RegisterredRolePermissionHistories()
		{
			// DictionaryBase implements IDictionary explicitly, so the collection keeps a
			// reference to itself typed as the interface to reach Add and Contains.
			m_diction = this;
		}
	
		private System.Collections.IDictionary m_diction;

		public bool Contains(long key)
		{
			// A key outside the int range returns false before the cast, so 5000000000 is never
			// truncated into some other key; a key in range is looked up as an int.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}
		//	-------
		//	Init 
		//	-------
		private Root m_Root;
		private DataObjectBase m_Parent;

		public void Init(Root root,DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps whatever parent was set earlier; the first call needs one,
			// because GetMembers reads the parent's type and identification.
			if(Parent != null)
				m_Parent = Parent;
			//	I can't call an overridable function from the constructor
			//	according to VStudio help
			//	==> explicit call to Initialize 
			//	otherwise it will be called everytime the object will be loaded in memory
			InitializeCollection();
		}
		//	-----------------
		//	Initialize
		//	-----------------
		protected virtual bool InitializeCollection()
		{
			// Loading happens only while the collection is empty, so a repeated Init does not
			// reload or re-add the same versions.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		//
		//	-----------------
		//	GetMembers
		//	-----------------
		private void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				RegisterredRolePermissionHistory obj;
				foreach(System.Data.DataRow dr in dt.Rows)
				{
					// The factory may return null, and such rows are skipped rather than added.
					obj = CreateMember(dr);
					if(obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch(Exception Ex)
			{
				throw Ex;
			}
		}
		//	--------------
		//	AddMember
		//	--------------
		internal void AddMemberToCollection(RegisterredRolePermissionHistory Obj)
		{
			// Adding a version that is already present throws, because the underlying hashtable
			// rejects duplicate keys.
			m_diction.Add(Obj.StampVersion,Obj);
		}
		//	---------
		//	Index
		//	---------
		public RegisterredRolePermissionHistory this[int index]
		{
			get
			{ 
				// Position follows the hashtable's enumeration order, not load or version order; a
				// negative or too large index ends the walk and returns null.
				int i = -1;
				RegisterredRolePermissionHistory thecur = null;
				RegisterredRolePermissionHistories.RegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
				while(enumerator.MoveNext())
				{
					i++;
					thecur = enumerator.Current;
					if (i == index)
					{
						return thecur;
					}
				}
				return null;
			}
		}
		//	-------------
		//	GetEnumerator
		//	-------------
		private RegisterredRolePermissionHistories.RegisterredRolePermissionHistoriesEnumerator GetEnumerator()
		{
			return new RegisterredRolePermissionHistories.RegisterredRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}
		//
		//	---------
		//	Timestamp
		//	---------
		public RegisterredRolePermissionHistory this[DateTime Index]
		{
			get
			{ 
				return this.TimeStamp(Index);
			}
		}

		private RegisterredRolePermissionHistory TimeStamp(DateTime TimeStamp)
		{
			RegisterredRolePermissionHistory obj = null;
			RegisterredRolePermissionHistories.RegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj != null)
				{
					// DateTime.Equals compares ticks only, so a stamp must match to the tick to be
					// found.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return obj;
					}
				}
			}
			return null;
		}
		//
		//	-----------------
		//	GetHistoryByVersion
		//	-----------------
		public RegisterredRolePermissionHistory GetHistoryByVersion(int Version)
		{
			RegisterredRolePermissionHistory obj = null;
			RegisterredRolePermissionHistories.RegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj.StampVersion == Version)
				{
					return obj;
				}
			}
			return null;
		}
		//	-------------
		//	Create member
		//	-------------
		protected internal RegisterredRolePermissionHistory CreateMember(System.Data.DataRow dr)
		{
			RegisterredRolePermissionHistory Obj = m_Root.Factory.CreateRegisterredRolePermissionHistory(m_Root,m_Parent);
			if (Obj != null)
			{
				Obj.RefreshStamp(dr);
			}
			return Obj;
		}
	
		//	-------
		//	class RegisterredRolePermissionHistoriesEnumerator
		//	-------
		public class RegisterredRolePermissionHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public RegisterredRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public RegisterredRolePermissionHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Each base item is a DictionaryEntry whose Value is the history entry; the
					// version key is dropped here.
					return (RegisterredRolePermissionHistory)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		//	-----------
		//	endof class RegisterredRolePermissionHistoriesEnumerator
		//	-----------
	}
}
