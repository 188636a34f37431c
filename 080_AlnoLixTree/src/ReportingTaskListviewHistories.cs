/*
 * Holds the history records of one parent data object, loaded from the database and keyed by stamp
 * version. Init stores the root and parent, then fills the collection only while it is empty. Each
 * database row becomes a history object through the root's factory. Lookups by position, timestamp
 * or version walk the typed enumerator, which unwraps the hashtable's DictionaryEntry values.
 */
#region Using directives

using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;

#endregion

namespace AlnoLix.Tree
{
	/// <summary>
	///	IMPORTANT!! 
	/// </summary>
	/// <remarks>
	///	DO NOT MODIFY THIS FILE - IT IS AUTO-GENERATED.<br></br>
	///	ALL MANUAL CHANGES WILL BE LOST!
	/// </remarks> 
	public class ReportingTaskListviewHistories : DictionaryBase
	{
		IDictionary m_diction = null;
		Root m_Root = null;
		DataObjectBase m_Parent = null;

		internal ReportingTaskListviewHistories() : base()
		{
			// Going through the IDictionary view lets Add run DictionaryBase's validation and
			// insert hooks.
			m_diction = this;
		}

		/// <summary>
		///  key is a version stamp
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		public bool Contains(long key)
		{
			// The range check stops the narrowing cast from wrapping: 4294967297 would otherwise
			// become 1 and could match version 1, but here it returns false.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
			
		public void Clear()
		{
		}

		/// <summary>
		/// This must run before any lookup, and the first call needs a non-null Parent, since
		/// GetMembers reads its type and ID; a later null Parent keeps the earlier one.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if(Parent != null)
				m_Parent = Parent;
			// Loading happens only when Count is 0, so calling Init again on a filled collection
			// does not reload it.
			InitializeCollection();
		}

		/// <summary>
		/// init the Collection
		/// </summary>
		/// <returns></returns>
		protected virtual bool InitializeCollection()
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Fills the collection
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// Rows are selected by the parent's object type and its Guid as upper-case text;
				// null results from CreateMember are skipped.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ReportingTaskListviewHistory Obj;
				foreach(DataRow dr in dt.Rows)
				{
					Obj = CreateMember(dr);
					if (Obj != null)
						AddMemberToCollection(Obj);
				}
			}
			catch( Exception ex)
			{
				throw ex;
			}
		}
		internal void AddMemberToCollection(ReportingTaskListviewHistory Obj)
		{
			// A second entry with the same StampVersion makes the hashtable's Add throw.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		public ReportingTaskListviewHistory this[int index]
		{
			get
			{
				// Position follows hashtable enumeration order, not load order; a negative or
				// too-large index returns null.
				int i = -1;
				ReportingTaskListviewHistory retval = null;
				ReportingTaskListviewHistoriesEnumerator enu = GetEnumerator();
				while(enu.MoveNext())
				{
					i++;
					retval = enu.Current;
					if (i == index)
						return retval;
				}
				return null;
			}
		}
		private ReportingTaskListviewHistoriesEnumerator GetEnumerator()
		{
			return new ReportingTaskListviewHistoriesEnumerator(base.GetEnumerator());
		}


		public ReportingTaskListviewHistory this[DateTime Index]
		{
			get { return TimeStamp(Index); }
		}
		private ReportingTaskListviewHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingTaskListviewHistory retval = null;
			ReportingTaskListviewHistoriesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				retval = enu.Current;
				if (retval != null)
				{
					if (retval.StampTime.Equals(TimeStamp))
						return retval;
				}
			}
			return null;
		}
		public ReportingTaskListviewHistory GetHistoryByVersion( int Version)
		{
			ReportingTaskListviewHistory retval = null;
			ReportingTaskListviewHistoriesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				retval = enu.Current;
				if (retval.StampVersion == Version)
					return retval;
			}
			return null;
		}
		protected internal ReportingTaskListviewHistory CreateMember(DataRow dr)
		{
			ReportingTaskListviewHistory newObj = m_Root.Factory.CreateReportingTaskListviewHistory(m_Root, m_Parent );
			if (newObj != null)
				newObj.RefreshStamp(dr);
			return newObj;
		}

		/// <summary>
		///	Custom enumerator class for ReportingTaskListviewHistories.
		/// </summary>
		public class ReportingTaskListviewHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			public ReportingTaskListviewHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingTaskListviewHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					
					DictionaryEntry entry = (DictionaryEntry)current;
					return (ReportingTaskListviewHistory)entry.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	} // end of class ReportingTaskListviewHistories

}	//	End of namespace
