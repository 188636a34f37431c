using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of ReportingRegisterredRolePermissionHistory.
	/// </summary>
	public class ReportingRegisterredRolePermissionHistories : DictionaryBase
	{
		/// <summary>
		/// Implement a generic enumerator for collection.
		/// </summary>
		public class ReportingRegisterredRolePermissionHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Constructor IEnumerator baseEnum.
			/// </summary>
			/// <param name="baseEnum">The original enumerator object.</param>
			public ReportingRegisterredRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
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
			public ReportingRegisterredRolePermissionHistory Current
			{
				get
				{	
					DictionaryEntry de = (DictionaryEntry)this.baseEnumerator.Current;
					return (ReportingRegisterredRolePermissionHistory)de.Value;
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
		internal ReportingRegisterredRolePermissionHistories()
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
			// Reloading happens only when the collection is empty, so calling Init a second time
			// after a successful load changes only the root and the parent.
			InitializeCollection();
		}

		/// <summary>
		/// (Override) Initialize member collection, this method will be called only one in its life cycle.(Internal)
		/// </summary>
		/// <returns>Returns TRUE if init successfully; else return FALSE</returns>
		protected virtual bool InitializeCollection()
		{
			// An empty history is queried again on every Init.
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
				// A null m_Parent throws here; the parent ID is passed in upper case.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
					ReportingRegisterredRolePermissionHistory member = CreateMember(dr);
					if (member != null)
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch(Exception e)
			{
				// throw e resets the stack trace to this line.
				throw e;
			}
		}

		/// <summary>
		/// Add object to Collection.(Internal)
		/// </summary>
		/// <param name="Obj">Object</param>
		internal void AddMemberToCollection(ReportingRegisterredRolePermissionHistory Obj)
		{
			// A duplicate StampVersion throws ArgumentException and stops the load partway
			// through.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion
		#region Properties
		/// <summary>
		/// Get ReportingRegisterredRolePermissionHistory with specified index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns>ReportingRegisterredRolePermissionHistory at target <c>index</c>.</returns>
		public ReportingRegisterredRolePermissionHistory this[int index]
		{
			get
			{
				// Position follows hash table enumeration order, not version order; an index out
				// of range gives null.
				int i = -1;
				ReportingRegisterredRolePermissionHistory o = null;
				ReportingRegisterredRolePermissionHistoriesEnumerator it = this.GetEnumerator();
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
		private ReportingRegisterredRolePermissionHistoriesEnumerator GetEnumerator()
		{
			return new ReportingRegisterredRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Get ReportingRegisterredRolePermissionHistory with specified datetime.
		/// </summary>
		/// <param name="Index">Index.</param>
		/// <returns>ReportingRegisterredRolePermissionHistory with specified datetime.</returns>
		public ReportingRegisterredRolePermissionHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>
		/// Get ReportingRegisterredRolePermissionHistory with specified datetime.
		/// </summary>
		/// <param name="TimeStamp">Stamp.</param>
		/// <returns>ReportingRegisterredRolePermissionHistory with specified datetime.</returns>
		private ReportingRegisterredRolePermissionHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingRegisterredRolePermissionHistory o = null;
			ReportingRegisterredRolePermissionHistoriesEnumerator it = GetEnumerator();
			while (it.MoveNext())
			{
				o = it.Current;
				if (o != null)
				{
					// Only an exact DateTime match is found; otherwise the result is null.
					if (o.StampTime.Equals(TimeStamp))
						return o;
				}
			}
			return null;
		}
		#endregion
		#region Operations
		/// <summary>
		/// Get ReportingRegisterredRolePermissionHistory by <c>Version</c>.
		/// </summary>
		/// <param name="Version">Version.</param>
		/// <returns>Returns ReportingRegisterredRolePermissionHistory with <c>Version</c>.</returns>
		public ReportingRegisterredRolePermissionHistory GetHistoryByVersion(int Version)
		{
			ReportingRegisterredRolePermissionHistory o = null;
			ReportingRegisterredRolePermissionHistoriesEnumerator it = GetEnumerator();
			while (it.MoveNext())
			{
				o = it.Current;
				// A null value here would throw, because there is no null check.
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
		protected internal ReportingRegisterredRolePermissionHistory CreateMember(DataRow dr)
		{
			ReportingRegisterredRolePermissionHistory o = m_Root.Factory.CreateReportingRegisterredRolePermissionHistory(m_Root, m_Parent);
			if (o != null)
			{
				// The stamp version and time set by RefreshStamp become the key and the lookup
				// values for this member.
				o.RefreshStamp(dr);			
			}
			return o;
		}

		#endregion // Common Implementation
	}// ReportingRegisterredRolePermissionHistories
}
