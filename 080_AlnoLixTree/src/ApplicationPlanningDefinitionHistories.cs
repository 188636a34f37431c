using System;
using System.Data;
using System.Collections.Generic;
using System.Collections;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// contains the generic collection of children of type ApplicationPlanningDefinitionHistory
	/// </summary>
	public class ApplicationPlanningDefinitionHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Points at this object itself, so Add and Contains work on the base dictionary, keyed by
		/// stamp version.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ApplicationPlanningDefinitionHistories() : base() 
		{
			// Assigned in the constructor so all members share the one inner dictionary.
			m_diction = this;
		}

		/// <summary>
		/// returns true if a ApplicationPlanningDefinitionHistory with the given version is already listed
		/// </summary>
		/// <param name="key">the version of the object</param>
		/// <returns></returns>
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// does nothing; the entries of this collection are kept
		/// </summary>
		public new void Clear() 
		{
		}

		/// <summary>
		/// initializes the collection of histories
		/// </summary>
		/// <param name="root"></param>
		/// <param name="Parent"></param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null parent keeps any earlier parent, so Init can be repeated with only a new
			// root.
			if(Parent != null) 
			{
				m_Parent = Parent;
			}
			// Loads only when the collection is empty, so later Init calls do not reload or
			// duplicate entries.
			InitializeCollection();
		}

		/// <summary>
		/// reads all stamp entries if not already read
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Returns true only when a load was attempted.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// reads the history entries of the parent object from the server
		/// </summary>
		private void GetMembers()
		{
            try
			{
                // The parent id is sent in upper case text together with the parent's type name.
                // Both m_Root and m_Parent must be set before this call.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					// A null from the factory is skipped instead of being added.
					ApplicationPlanningDefinitionHistory member =  CreateMember(dr);
					if(member != null) 
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch (Exception exc)
			{
				throw exc;
			}
		}

		/// <summary>
		/// Adds an item to this collection
		/// </summary>
		/// <param name="Obj">an instance of ApplicationPlanningDefinitionHistory class</param>
		internal void AddMemberToCollection(ApplicationPlanningDefinitionHistory Obj)
		{	
			// Keyed by stamp version, so two rows with the same version make the dictionary's Add
			// throw.
			m_diction.Add(Obj.StampVersion,Obj);
		}

		#region indexers
		/// <summary>
		/// indexer function by int
		/// </summary>
		public ApplicationPlanningDefinitionHistory this[int index]
		{
			get
			{
				// Counts from 0 in dictionary enumeration order, which need not follow version
				// order.
				int i = -1;
				ApplicationPlanningDefinitionHistory obj = null;
				ApplicationPlanningDefinitionHistoriesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					i++;
					obj = enumerator.Current;
					if (i == index)
					{
						return obj;
					}
				}
				// Negative or too large indexes give null.
				return null;
			}
		}

		/// <summary>
		/// returns the enumerator 
		/// </summary>
		private ApplicationPlanningDefinitionHistoriesEnumerator GetEnumerator() 
		{
			return new ApplicationPlanningDefinitionHistoriesEnumerator( base.GetEnumerator());
		}		


		/// <summary>
		/// indexer by datetime
		/// </summary>
		public ApplicationPlanningDefinitionHistory this[System.DateTime Index]
		{
			get
			{
				// An exact DateTime match is required, so a time that differs only in ticks finds
				// nothing.
				return TimeStamp(Index);					
			}
		}
		#endregion indexer

		/// <summary>
		/// gets a ApplicationPlanningDefinitionHistory by its timestamp(DateTime)
		/// </summary>
		/// <param name="TimeStamp">the timestamp</param>
		/// <returns>returns a ApplicationPlanningDefinitionHistory that has the timestamp of the parameter; null if not available</returns>
		private ApplicationPlanningDefinitionHistory TimeStamp(System.DateTime TimeStamp) { 
			ApplicationPlanningDefinitionHistory hc  = null;
			ApplicationPlanningDefinitionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				hc = enumerator.Current;
				if (hc != null) {
					// Returns the first entry in enumeration order with an equal stamp time.
					if(hc.StampTime.Equals(TimeStamp)) 	{  
						return hc ;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// returns the ApplicationPlanningDefinitionHistory with the given version; null if not available
		/// </summary>
		public ApplicationPlanningDefinitionHistory GetHistoryByVersion(int Version) { 
			ApplicationPlanningDefinitionHistory hc  = null;
			ApplicationPlanningDefinitionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				hc = enumerator.Current;
				// The int argument is widened for the comparison, and entries are assumed to be
				// non-null here.
				if(hc.StampVersion == Version) 
				{  
					return hc ;
				}
			}
			return null;
		}

		#region Create
		/// <summary>
		/// creates a new ApplicationPlanningDefinitionHistory instance and sets root, parent
		/// </summary>
		/// <param name="dr">datarow</param>
		protected internal ApplicationPlanningDefinitionHistory CreateMember(System.Data.DataRow dr) 
		{
			// The member is created with the root and parent. Its data comes only from the stamp
			// row.
			ApplicationPlanningDefinitionHistory member = m_Root.Factory.CreateApplicationPlanningDefinitionHistory(m_Root, m_Parent);
			if (member != null)
			{
				member.RefreshStamp(dr);
			}
			return member;
		}
		#endregion Create
		
		#region Enumerator
		/// <summary>
		/// an Enumerator for Stamp instances. it allows to iterate through the collection of Stamps
		/// </summary>
		public class ApplicationPlanningDefinitionHistoriesEnumerator 
		{
			private IEnumerator baseEnumerator;
	
			/// <summary>
			/// creates an enumerator from IEnumerator
			/// </summary>
			/// <param name="baseEnum">the dictionaries dictionary's enumerator</param>
			public ApplicationPlanningDefinitionHistoriesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}
	
			/// <summary>
			/// iterates to the next member in the collection
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
	
			/// <summary>
			/// returns the current ApplicationPlanningDefinitionHistory
			/// </summary>
			public ApplicationPlanningDefinitionHistory Current 
			{
				get
				{
					object current = baseEnumerator.Current;
					// Exposes the value of each dictionary entry.
					return (ApplicationPlanningDefinitionHistory)(((DictionaryEntry) current).Value);
				}
			}
			
			/// <summary>
			/// resets to enumerator to point to the beginning of the collection
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		#endregion Enumerator

	}
}
