/*
 * Collects the history entries of one parent data object in a dictionary keyed by StampVersion.
 * Init stores the root and parent and loads the entries only while the collection is empty.
 * GetMembers asks m_Root.Data.SelectHistoryIDs for rows matching the parent's object type and
 * upper-case ID, and CreateMember turns each row into a history filled only with its stamp data.
 * Lookups by position, time stamp or version walk the entries one by one.
 */
using System;
using System.Collections;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Pool;
using log=AlnoLix.Tools.Log.LOG;
namespace AlnoLix.Tree
{		
	/// <summary>
	/// Member histories of a <c>ProjectVariableRoleValue</c>.
	/// </summary>
	public class ProjectVariableRoleValueHistories : System.Collections.DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		#region Implementation
		internal ProjectVariableRoleValueHistories():base()
		{
			// Routes adds and lookups through this object's own IDictionary view, so entries land
			// in the DictionaryBase storage.
			m_diction = this ;	
		}
		
		/// <summary>
		/// The key is narrowed to int before the lookup, so it matches only entries stored under an
		/// int key. A value outside the int range returns false before any cast; for example,
		/// 5,000,000,000 gives false.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		/// <summary>
		/// Leaves the entries in place. Because it hides the base Clear, a call made through a
		/// DictionaryBase or IDictionary reference still empties the collection.
		/// </summary>
		public void Clear()
		{
		}
		
		private new ProjectVariableRoleValueHistoriesEnumerator GetEnumerator()
		{
			return new ProjectVariableRoleValueHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// A null Parent keeps whatever parent was stored before.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			
			InitializeCollection();
		}
		
		/// <summary>
		/// Loads only while the collection is empty, so calling Init again does not add a second
		/// set of entries; the return value tells whether a load ran.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if( this.Count == 0 )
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
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(System.Data.DataRow dr in dt.Rows)
				{
					ProjectVariableRoleValueHistory mem = CreateMember(dr);
					if( mem != null)
					{
						AddMemberToCollection(mem);
					}
				}
			}
			catch(Exception ex)
			{
				throw ex ;
			}
		}
		internal void AddMemberToCollection(ProjectVariableRoleValueHistory Obj)
		{
			// The underlying Hashtable throws ArgumentException if two rows share a StampVersion.
			m_diction.Add(Obj.StampVersion,Obj);
		}
		
		/// <summary>
		/// Retrieve the ProjectVariableRoleValueHistory object with the specified index number.
		/// </summary>		
		public ProjectVariableRoleValueHistory this[int index]
		{
			get
			{
				// Position follows the dictionary's hash order, not version or time order. An
				// index past the end, or a negative one, returns null.
				int i = -1 ;
				ProjectVariableRoleValueHistory obj = null ;
				ProjectVariableRoleValueHistories.ProjectVariableRoleValueHistoriesEnumerator enumerator = GetEnumerator();
				while( enumerator.MoveNext() )
				{
					i = i + 1 ;
					obj = enumerator.Current ;
					if ( i == index )
					{
						return obj;
					}
				}
							
				return null;
			}
		}
		/// <summary>
		/// Retrieve the ProjectVariableRoleValueHistory object with the specified time stamp.
		/// </summary>
		public ProjectVariableRoleValueHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		/// <summary>
		/// Retrieve the ProjectVariableRoleValueHistory object of the specified time
		/// </summary>
		private ProjectVariableRoleValueHistory TimeStamp(DateTime TimeStamp)
		{
			// Needs an exact DateTime match through Equals and returns the first hit in hash
			// order; null entries are skipped.
			ProjectVariableRoleValueHistory history = null;
			ProjectVariableRoleValueHistories.ProjectVariableRoleValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				history = enumerator.Current;
            if (history != null)
			   {
				    if (history.StampTime.Equals(TimeStamp))
				    {
				    	    return history;
				    }
			   	}
			}			
			return null;
		}

		/// <summary>
		/// Retrieve the ProjectVariableRoleValueHistory object with the specified version of history
		/// </summary>
		public ProjectVariableRoleValueHistory GetHistoryByVersion(int Version)
		{
			ProjectVariableRoleValueHistory history = null;
			ProjectVariableRoleValueHistories.ProjectVariableRoleValueHistoriesEnumerator enumerator = GetEnumerator();
			while( enumerator.MoveNext())
			{
				history = enumerator.Current ;
				if( history.StampVersion == Version)
				{
					return history ;
				}
			}
			return null;
			
		}

		
		protected internal ProjectVariableRoleValueHistory CreateMember(System.Data.DataRow dr)
		{
			// A history the factory returns as null is not refreshed here, and GetMembers leaves
			// it out.
			ProjectVariableRoleValueHistory mem = m_Root.Factory.CreateProjectVariableRoleValueHistory(m_Root,m_Parent);
			if(mem != null)
			{
				mem.RefreshStamp(dr);
			}
			return mem ;
		}
		#endregion
		#region Nested type: ProjectVariableRoleValueHistoriesEnumerator
		/// <summary>
		/// Unwraps each DictionaryEntry from the base enumerator so that callers get typed history
		/// values.
		/// </summary>
		public class ProjectVariableRoleValueHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			#region Implementation
			
			public ProjectVariableRoleValueHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ProjectVariableRoleValueHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return ((ProjectVariableRoleValueHistory)((DictionaryEntry) obj).Value);
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
			#endregion
		}
		#endregion
	}
}
