/*
 * Collection of ProjectCommandHistory entries for one parent object, keyed by StampVersion. Init
 * stores the root and parent, then loads rows from SelectHistoryIDs only while the collection is
 * empty. Each row becomes an entry through the root Factory and RefreshStamp. Lookups by position,
 * time stamp or version all walk the entries in dictionary order.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.LogAPI.Main;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ProjectCommandHistories : System.Collections.DictionaryBase
	{
		private IDictionary m_diction;
		private Root						m_Root;
		DataObjectBase			m_Parent;
		internal ProjectCommandHistories() : base()
		{
			// m_diction is the instance itself seen as IDictionary, so adds go through
			// DictionaryBase's inner table.
			m_diction = this;
		}
		/// <summary>
		/// The range check comes before the cast, so a key such as 4294967297, which would wrap to
		/// 1 as an int, returns false.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		public void Clear()
		{
			//don't want to do this
		}
		/// <summary>
		/// A null Parent leaves any earlier parent in place.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if(Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		/// <summary>
		/// Returns true only when it ran a load, which happens just while Count is zero.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if(Count == 0)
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
				// The parent id is passed as an upper-case string together with the parent's
				// object type.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ProjectCommandHistory obj;
				foreach(DataRow dr in dt.Rows)
				{
					obj = (CreateMember(dr));
					if(obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}
		/// <summary>
		/// Keyed by StampVersion, so a second entry with the same version makes Add throw.
		/// </summary>
		internal void AddMemberToCollection(ProjectCommandHistory Obj)
		{
			m_diction.Add(Obj.StampVersion,Obj);
		}
 		
 		/// <summary>
 		/// Positions follow hash table enumeration order, not version order; an out-of-range index
 		/// gives null.
 		/// </summary>
 		public ProjectCommandHistory this[int index]
		{
			get
			{
				int i = -1;
				ProjectCommandHistory ret = null;
				ProjectCommandHistoriesEnumerator enumerator = GetEnumerator();
				while(enumerator.MoveNext())
				{
					i++;
					ret = enumerator.Current;
					if(i == index)
					{
						return ret;
					}
				}
				return null;
			}
		}

		private ProjectCommandHistoriesEnumerator GetEnumerator()
		{
			return new ProjectCommandHistoriesEnumerator(base.GetEnumerator());
		}
		
		public class ProjectCommandHistoriesEnumerator
		{
				private System.Collections.IEnumerator baseEnumerator;
				public ProjectCommandHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
				{
					this.baseEnumerator = baseEnum;
				}
				public bool MoveNext()
				{
					return this.baseEnumerator.MoveNext();
				}
				public ProjectCommandHistory Current
				{
					get
					{
						object current = this.baseEnumerator.Current;
						object value = ((System.Collections.DictionaryEntry) current).Value;
						return (ProjectCommandHistory) value;
					}
				}
				public void Reset()
				{
					this.baseEnumerator.Reset();
				}
		}
 		
 		
		public ProjectCommandHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// Needs an exact DateTime match and returns the first one found.
		/// </summary>
		private ProjectCommandHistory TimeStamp(System.DateTime TimeStamp)
		{
			ProjectCommandHistory member = null;
			
			ProjectCommandHistoriesEnumerator objenum = GetEnumerator();
			
			while(objenum.MoveNext())
			{
				member = objenum.Current;
				if(member != null)
				{
					if(member.StampTime.Equals(TimeStamp))
					{
						return member;
					}
				}
			}
			
			return null;
		}
		
		public ProjectCommandHistory GetHistoryByVersion(int Version)
		{
			ProjectCommandHistory member = null;
			
			ProjectCommandHistoriesEnumerator objenum = GetEnumerator();
			
			while(objenum.MoveNext())
			{
				member = objenum.Current;
				
				if(member.StampVersion == Version)
				{
					return member;
				}
				
			}
			return null;
		}
		
		/// <summary>
		/// The factory gets the root and parent; RefreshStamp then fills the stamp data from the
		/// row.
		/// </summary>
		protected internal ProjectCommandHistory CreateMember(System.Data.DataRow dr)
		{
			ProjectCommandHistory obj =  m_Root.Factory.CreateProjectCommandHistory(m_Root, m_Parent);
			if(obj != null)
				obj.RefreshStamp(dr);
			return obj;
		}
	}
}
