using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of ReportingJoinedUserHistory.
	/// </summary>
	public class ReportingJoinedUserHistories : DictionaryBase
	{
		/// <summary>
		/// Implement a generic enumerator for collection.
		/// </summary>
		public class ReportingJoinedUserHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Constructor IEnumerator baseEnum.
			/// </summary>
			/// <param name="baseEnum">The original enumerator object.</param>
			public ReportingJoinedUserHistoriesEnumerator(IEnumerator baseEnum)
			{	
				// ctor
				this.baseEnumerator = baseEnum;
			}
			/// <summary>
			/// Check if it exist next object.
			/// </summary>
			/// <returns>If does not exist next object, return false.</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}				
			/// <summary>
			/// Return current value.
			/// </summary>
			public ReportingJoinedUserHistory Current
			{
				get
				{	
					DictionaryEntry de = (DictionaryEntry)this.baseEnumerator.Current;
					return (ReportingJoinedUserHistory)de.Value;
				}
			}
			/// <summary>
			/// Move pointer to start position.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}

	    /// <summary>
	    /// Stock collection implementation.
	    /// This DictionaryBase class provides the abstract base class for a strongly 
	    /// typed collection of key-and-value pairs.
	    /// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#region Checkout/Constructor
		/// <summary>
		/// Constructor of collection.
		/// </summary>
		internal ReportingJoinedUserHistories()
		{
			m_diction = this;
		}
		#endregion
		#region Standard ddcs interfaces
		/// <summary>
		/// Check if key exists.
		/// </summary>
		/// <returns> Return True if exist, else it return False.</returns>
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		/// <summary>
		/// Remove all elements of collection from memory.
		/// </summary>
		public void Clear()
		{
			// Noting is needed here, because we mapping the result of last call from server to this collection
			// in osedRoot it force alive original object to refresh it's collection;
		}
		#endregion
		#region Refresh/Update
		// After refresh (update the result (dataset)  into root collections), the base object want add it self 
		// into collection by call this interface
		/// <summary>
		/// Init collection.
		/// </summary>
		/// <param name="root">The Root object.</param>
		/// <param name="Parent">Parent object.</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
				m_Parent = Parent;	// because we can not create it directly, we always pass parent object
			// A load happens only when Count is zero, so a repeated Init after a load does not
			// refresh.
			InitializeCollection();
		}

		/// <summary>
		/// (Override) Initialize member collection, this method will be called only one in its life cycle.(Internal)
		/// </summary>
		/// <returns>Returns TRUE if init successfully; else return FALSE</returns>
		protected virtual bool InitializeCollection()
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Select and init all member from datasource.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// m_Parent must be set first, or this throws; the ID is sent in upper case.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
					ReportingJoinedUserHistory member = CreateMember(dr);
					if (member != null)
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch(Exception e)
			{
				// throw e loses the original stack trace.
				throw e;
			}
		}

		/// <summary>
		/// Add object to Collection.(Internal)
		/// </summary>
		/// <param name="Obj">Object</param>
		internal void AddMemberToCollection(ReportingJoinedUserHistory Obj)
		{
			// Two rows with the same StampVersion make Add throw, aborting the remaining rows.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion
		#region Properties
		/// <summary>
		/// Get ReportingJoinedUserHistory with specified index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns>ReportingJoinedUserHistory at target <c>index</c>.</returns>
		public ReportingJoinedUserHistory this[int index]
		{
			get
			{
				// Positions follow hash table order, not version order; an index out of range
				// returns null.
				int i = -1;
				ReportingJoinedUserHistory o = null;
				ReportingJoinedUserHistoriesEnumerator it = this.GetEnumerator();
				while (it.MoveNext())
				{
					i++;
					o = it.Current;
					if (i == index)
						return o;
				}
				return null;
			}
		}
		/// <summary>
		/// Enumerator of collection.
		/// </summary>
		/// <returns>Enumerator of collection.</returns>
		private ReportingJoinedUserHistoriesEnumerator GetEnumerator()
		{
			return new ReportingJoinedUserHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Get ReportingJoinedUserHistory with specified datetime.
		/// </summary>
		/// <param name="Index">Index.</param>
		/// <returns>ReportingJoinedUserHistory with specified datetime.</returns>
		public ReportingJoinedUserHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>
		/// Get ReportingJoinedUserHistory with specified datetime.
		/// </summary>
		/// <param name="TimeStamp">Stamp.</param>
		/// <returns>ReportingJoinedUserHistory with specified datetime.</returns>
		private ReportingJoinedUserHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingJoinedUserHistory o = null;
			ReportingJoinedUserHistoriesEnumerator it = GetEnumerator();
			while (it.MoveNext())
			{
				o = it.Current;
				if (o != null)
				{
					// The time must match to the tick, or the result is null.
					if (o.StampTime.Equals(TimeStamp))
						return o;
				}
			}
			return null;
		}
		#endregion
		#region Operations
		/// <summary>
		/// Get ReportingJoinedUserHistory by <c>Version</c>.
		/// </summary>
		/// <param name="Version">Version.</param>
		/// <returns>Returns ReportingJoinedUserHistory with <c>Version</c>.</returns>
		public ReportingJoinedUserHistory GetHistoryByVersion(int Version)
		{
			ReportingJoinedUserHistory o = null;
			ReportingJoinedUserHistoriesEnumerator it = GetEnumerator();
			while (it.MoveNext())
			{
				o = it.Current;
				// There is no null check, so a null value would throw.
				if (o.StampVersion == Version)
					return o;
			}
			return null;
		}
		#endregion


        #region Common Implementation
		/// <summary>
		/// Create object for reader.
		/// </summary>
		/// <param name="dr">Source reader.</param>
		/// <returns>Created object.</returns>
		protected internal ReportingJoinedUserHistory CreateMember(DataRow dr)
		{
			ReportingJoinedUserHistory o = m_Root.Factory.CreateReportingJoinedUserHistory(m_Root, m_Parent);
			if (o != null)
			{
				o.RefreshStamp(dr);			
			}
			return o;
		}

		#endregion // Common Implementation
	}// ReportingJoinedUserHistories
}
