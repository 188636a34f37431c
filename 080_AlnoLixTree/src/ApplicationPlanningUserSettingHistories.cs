using System; 
using System.Data;
using System.Collections; 
using AlnoLix.Tools; 
using AlnoLix.Resource; 

namespace AlnoLix.Tree
{
	/// <summary>
	/// History entries for one parent object, keyed by StampVersion. Members are loaded from the
	/// database on Init when the collection is empty.
	/// </summary>
	public class ApplicationPlanningUserSettingHistories : DictionaryBase
	{		
		#region Private Members
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#endregion

		#region Constructors


		internal ApplicationPlanningUserSettingHistories()
		{
			// The dictionary interface of this instance is used as the store, so members land in
			// the inner hashtable of DictionaryBase.
			m_diction = this;
		}
		#endregion 
	
		#region Public Methods
		/// <summary>
		/// Keys are int stamp versions, so a long key is looked up as the matching int key.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		/// <summary>
		/// This Clear does nothing, so the loaded history stays in place.
		/// </summary>
		public void Clear()
		{
		}
		#endregion
		#region Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Internal Methods for AddOn assemblies
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		public void Init(Root root, DataObjectBase Parent)
		{
			this.m_Root = root;

			// A null Parent leaves any earlier parent in place. GetMembers dereferences m_Parent,
			// so a first Init with a null Parent fails.
			if(Parent != null)
				this.m_Parent = Parent;

			InitializeCollection();
		}
		#endregion
		#region Protected Methods

		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Protected Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		protected virtual bool InitializeCollection()
		{
			// Members are loaded only once. A later Init on a collection that already has entries
			// does not reload it.
			if(Count == 0)
			{	
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}

		private void GetMembers()
		{
			try
			{
				// History IDs are selected by the parent's object type and its upper-cased ID.
				DataTable dt = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
				ApplicationPlanningUserSettingHistory obj = null;
				foreach (DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null)
					{
						this.AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception e)
			{
				// Rethrowing with "throw e" resets the stack trace to this line.
				throw e;
			}
		}
		
		internal void AddMemberToCollection(ApplicationPlanningUserSettingHistory Obj)
		{	
			// Two rows with the same StampVersion make Hashtable.Add throw, which aborts loading.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion
		
		#region Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This property returns the ApplicationPlanningUserSettingHistory object on the specified index.
		/// </summary>
		/// <param name="index">A zero based index value.</param>
		public ApplicationPlanningUserSettingHistory this[int index]
		{
			get
			{
				// Positions follow the hashtable's enumeration order, not the version order.
				int pos                 = -1;
				ApplicationPlanningUserSettingHistory returnObject = null;
				ApplicationPlanningUserSettingHistories.ApplicationPlanningUserSettingHistoriesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					pos++;
					returnObject = enumerator.Current;
					if (pos == index)
					{
						return returnObject;
					}
				}
				return null;
			}
		}
		#endregion
		#region Public Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		private ApplicationPlanningUserSettingHistories.ApplicationPlanningUserSettingHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationPlanningUserSettingHistories.ApplicationPlanningUserSettingHistoriesEnumerator(this.InnerHashtable.GetEnumerator());
		}
		#endregion
		#region Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Index Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This property returns the ApplicationPlanningUserSettingHistory object timestamped at the specified date.
		/// </summary>
		/// <param name="Index">A datetime object specifiend the timestamp</param>
		public ApplicationPlanningUserSettingHistory this [System.DateTime Index] 
		{
			get 
			{
				return this.TimeStamp(Index);
			}
		}
		/// <summary>
		/// The first entry whose StampTime exactly equals the given DateTime is returned, or null
		/// if there is none.
		/// </summary>
		private ApplicationPlanningUserSettingHistory TimeStamp(System.DateTime TimeStamp)
		{
			ApplicationPlanningUserSettingHistory returnObj = null;
			ApplicationPlanningUserSettingHistories.ApplicationPlanningUserSettingHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				returnObj = enumerator.Current;
				if (returnObj != null)
				{
					if (returnObj.StampTime.Equals(TimeStamp))
					{
						return returnObj;
					}
				}
			}
			return null;
		}
		#endregion
		#region GetHistoryByVersion
		/// <summary>
		/// This method returns a ApplicationPlanningUserSettingHistory with it's timestamp version set to
		/// the specified value.
		/// </summary>
		/// <param name="Version">An integer value specifying the version of the object.</param>
		public ApplicationPlanningUserSettingHistory GetHistoryByVersion(int Version)
		{
			ApplicationPlanningUserSettingHistory Obj = null;
			ApplicationPlanningUserSettingHistories.ApplicationPlanningUserSettingHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				Obj = enumerator.Current;
				if (Obj.StampVersion == Version)
				{
					return Obj;
				}
			}
			return null;
		}
		#endregion		
		#region Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This method returns a new ApplicationPlanningUserSettingHistory member created from the specified DataRow.
		/// </summary>
		/// <param name="dr">A valid DataRow containing all data 
		/// member values.</param>
		protected internal ApplicationPlanningUserSettingHistory CreateMember(DataRow dr)
		{
			// Create empty object
			ApplicationPlanningUserSettingHistory obj = m_Root.Factory.CreateApplicationPlanningUserSettingHistory(this.m_Root, this.m_Parent);
			if(obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}
		#endregion
		#region Public Class ApplicationPlanningUserSettingHistoriesEnumerator
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Custom Enumerator
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// When called by the GetEnumerator method in the ApplicationPlanningUserSettingHistories class, this class
		/// provide an enumerator capable of iterating through a collection of ApplicationPlanningUserSettingHistory objects.
		/// </summary>
		public class ApplicationPlanningUserSettingHistoriesEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructor of an enimerator object.
			/// </summary>
			/// <param name="baseEnum">A valid inner GetEnumerator.</param>
			public ApplicationPlanningUserSettingHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Tries to positions the enumerator to the next member in the collection.
			/// Returns false if at end of collection.
			/// </summary>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

				/// <summary>
				/// Returns the current ApplicationPlanningUserSettingHistory in the collection.
				/// </summary>
				public ApplicationPlanningUserSettingHistory Current 
				{
					get 
					{
						object current = baseEnumerator.Current;
						return (ApplicationPlanningUserSettingHistory)((DictionaryEntry)current).Value;
					}
				}

			/// <summary>
			/// Reset position in collection to before the first member.
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}

}
