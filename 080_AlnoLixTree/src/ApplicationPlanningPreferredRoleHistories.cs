/*
 * Keeps the history entries of one parent object, keyed by each entry's StampVersion. Init stores
 * the root and parent and loads the rows once, while the collection is still empty. GetMembers
 * asks the root's data layer for the parent's history ids and turns each row into a stamped
 * history object through the root's factory. Lookups by position, time stamp or version walk the
 * entries through a typed enumerator that unwraps the DictionaryEntry values.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ApplicationPlanningPreferredRoleHistories.
	/// </summary>
	public class ApplicationPlanningPreferredRoleHistories : System.Collections.DictionaryBase
	{
		#region Data members

		/// <summary>
		/// Points at this instance, so adds and lookups go through DictionaryBase's IDictionary
		/// implementation and its inner hashtable.
		/// </summary>
		private IDictionary		m_diction;
		private Root		m_Root;
		private DataObjectBase	m_Parent;

		#endregion
		
		#region Constructor

		internal ApplicationPlanningPreferredRoleHistories() 
		{
			m_diction = this;
		}

		#endregion

		#region Checking Keys and Indexers
		
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}

		#endregion
		
		#region Initializing Methods

		/// <summary>
		/// Has an empty body, so calling it leaves every loaded entry in place.
		/// </summary>
		public void Clear()
		{
		}

		/// <summary>
		/// Must run before any lookup, because GetMembers needs m_Root and m_Parent. A null Parent
		/// keeps the previously stored parent instead of clearing it.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			this.m_Root = root;
			if (Parent != null)
				this.m_Parent = Parent;

			InitializeCollection();
		}

		#endregion

		#region Initialize Collection

		protected virtual bool InitializeCollection()
		{
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}

			return false;
		}

		#endregion

		#region Private Methods
		/// <summary>
		/// The parent id is upper-cased before the query. Each row becomes a member keyed by
		/// StampVersion, so two rows with the same version make the second Add throw.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ApplicationPlanningPreferredRoleHistory History;
				foreach(DataRow dr in dt.Rows)
				{
					History = CreateMember(dr);
					if (History != null)
						AddMemberToCollection(History);
				}

			}
			catch (Exception err)
			{
				throw err;
			}
		}

		internal void AddMemberToCollection(ApplicationPlanningPreferredRoleHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// Return object by index
		/// </summary>
		public ApplicationPlanningPreferredRoleHistory this[int index]
		{
			get
			{ 
				int i = -1;
				ApplicationPlanningPreferredRoleHistory obj = null;
				ApplicationPlanningPreferredRoleHistoriesEnumerator Enumerator = this.GetEnumerator();
				while(Enumerator.MoveNext())
				{
					i++;
					obj = Enumerator.Current;
					if (i == index)
						return obj;
				}

				return null ;
			}
		}

		private ApplicationPlanningPreferredRoleHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationPlanningPreferredRoleHistories.ApplicationPlanningPreferredRoleHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Return object by TimeStamp member
		/// </summary>
		public ApplicationPlanningPreferredRoleHistory this [DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// Return object by TimeStamp
		/// </summary>
		private ApplicationPlanningPreferredRoleHistory TimeStamp(DateTime TimeStamp)
		{
			ApplicationPlanningPreferredRoleHistory obj = null ;

			ApplicationPlanningPreferredRoleHistoriesEnumerator Enumerator = this.GetEnumerator();
			while(Enumerator.MoveNext())
			{
				obj = Enumerator.Current;
				if (obj != null)
				{
					if (obj.StampTime.Equals(TimeStamp))
						return obj ;
				}
			}
			
			return null ;
		}

		/// <summary>
		/// Scans every entry linearly rather than using the dictionary key, and returns null when
		/// no entry has that version.
		/// </summary>
		public ApplicationPlanningPreferredRoleHistory GetHistoryByVersion(int Version)
		{
			ApplicationPlanningPreferredRoleHistory obj = null ;

			ApplicationPlanningPreferredRoleHistoriesEnumerator Enumerator = this.GetEnumerator();
			while(Enumerator.MoveNext())
			{
				obj = Enumerator.Current;
				if (obj.StampVersion == Version)
					return obj ;
			}

			return null ;
		}

		/// <summary>
		/// The factory may return null, in which case no stamp is read and the caller skips the
		/// row.
		/// </summary>
		protected internal ApplicationPlanningPreferredRoleHistory CreateMember(DataRow dr)
		{
			ApplicationPlanningPreferredRoleHistory member = m_Root.Factory.CreateApplicationPlanningPreferredRoleHistory(m_Root, m_Parent);
			if (member != null)
			{
				member.RefreshStamp(dr);
			}		

			return member;
		}

		#endregion

		public class ApplicationPlanningPreferredRoleHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ApplicationPlanningPreferredRoleHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ApplicationPlanningPreferredRoleHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ApplicationPlanningPreferredRoleHistory)((DictionaryEntry)obj).Value;

				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

	}
}
