using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree {

	/// <summary>
	/// The class provides type AleaRoleSettingHistories to the runtime. It should not be modified.
	/// This collection type cannot be enumerated with GetEnumerator. You therefore have to use
	/// the following approach to access the collection's content:
	/// <para>
	/// AleaRoleSettingHistoriesInstance[index] 
	/// //where index is the sequence number from 0 to (count - 1). Please note that
	/// AleaRoleSettingHistoriesInstance(AleaRoleSettingHistoryStampDate) - does not work !!!
	/// </para>
	/// </summary>
	/// <remarks>Besides this type oritented information, there can also be retrieved some external stamp information
	/// which does not longer FIX to it's base type. The left behind information is in detail:
	/// <list type="bullet">
	/// <item>
	/// <description>
	/// StampUser
	/// </description>
	/// </item>
	/// <item>
	/// <description>
	/// StampStatus
	/// </description>
	/// </item>
	/// <item>
	/// <description>
	/// StampChecksum
	/// </description>
	/// </item>
	/// <item>
	/// <description>
	/// StampHost
	/// </description>
	/// </item>
	/// <item>
	/// <description>
	/// StampVersion
	/// </description>
	/// </item>
	/// <item>
	/// <description>
	/// StampOperations
	/// </description>
	/// </item>
	/// </list> </remarks>

	public class AleaRoleSettingHistories : DictionaryBase
	{
		/// <summary>
		/// This field refers to this same instance, so adding through it stores entries in the
		/// DictionaryBase table.
		/// </summary>
		private IDictionary m_diction = null;
		private Root m_Root;
		private DataObjectBase m_Parent;

	   /// <summary>
		/// Parameterless Constructor
		/// </summary>
		internal AleaRoleSettingHistories() : base() {
			m_diction = this;
		}

		/// <summary>
		/// Keys are stamp versions, so this tests for a version number and not for a timestamp or
		/// an id.
		/// </summary>
		public bool Contains(long key){
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// This hides the base Clear and does nothing, so the loaded history cannot be emptied
		/// through this type.
		/// </summary>
		public new void Clear(){
			//disabled GUI based add & delete & no MetaInfo
		}

		/// <summary>
		/// A null Parent keeps any parent set earlier. The store is read only while the collection
		/// is empty, so calling Init again does not reload it.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent){
			m_Root = root;
			if(Parent != null){
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			if (this.Count  ==  0)
			{
				GetMembers();
				return true;
			}
			return false;
		}


		/// <summary>
		/// Loads the history members of the parent object from the data store.
		/// </summary>
		private void GetMembers()
		{
			try {
				// The parent's id is passed as upper-case text, so this call needs a parent to
				// have been set.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper() );
				AleaRoleSettingHistory tempAleaRoleSettingHistory;
				foreach(DataRow dr in dt.Rows)
				{
					tempAleaRoleSettingHistory = CreateMember(dr);
					// Rows for which the factory returns null are skipped rather than added.
					if(tempAleaRoleSettingHistory != null){
						AddMemberToCollection(tempAleaRoleSettingHistory);
					}
				}
			}
			catch (Exception exc)
			{
				throw exc;
			}
		}

		internal void AddMemberToCollection(AleaRoleSettingHistory Obj){
			// The stamp version is the key, so two rows with the same version make Add throw, and
			// that ends the load with the members read so far.
			m_diction.Add(Obj.StampVersion, Obj);
		}

	
		/// <summary> Method: Item(int index)
		/// Entry point for breaking through to access members from an index
		/// with:
		/// <para>
		/// AleaRoleSettingHistoriesInstance[int] 
		/// </para>
		/// </summary>
		/// <param name="index">
		/// The sequential number as a value between from 0 to count - 1
		/// </param>
		/// <returns>
		/// AleaRoleSettingHistory - the runtime object, stamp history based of instance type "AleaRoleSetting" according to the sequential number in parameter. 
		/// This return value should be verified for consistency or error cases.
		/// </returns>
		public AleaRoleSettingHistory this[int index]{
			get
			{
				// Starts at -1 so that the first member moved to gets position 0.
				int j = -1; //Due to first raising member
				AleaRoleSettingHistory Obj = null;
				// Positions follow the enumeration order of the underlying table, which need not
				// be version order. An index out of range returns null.
				AleaRoleSettingHistoriesEnumerator iter = GetEnumerator();
				while (iter.MoveNext()) {
					j++;
					Obj = iter.Current;
					if (j == index) {
						return Obj;
					}
				}
				return null;
			}
		}

	    /// <summary>
		/// This class is a help to process enumerations instances of AleaRoleSettingHistory.
		///<example>
		/// AleaRoleSettingHistoriesEnumerator iter = primary.GetEnumerator();
		/// while (iter.MoveNext()) {
		/// 	iter.Current.GetType().ToString() ;
		/// }
		/// </example>
		///</summary>
		private AleaRoleSettingHistoriesEnumerator GetEnumerator() {
			// This is private, so outside callers can reach members only through the indexers and
			// GetHistoryByVersion.
			return new AleaRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// This public method permits index based access by searching for a TimeStamp exactly in this collection instance.
		/// For ex.:
		/// <para>
		/// AleaRoleSettingHistoriesInstance[StampDate] 
		/// //where StampDate is a System.DateTime timestamp value. Please note that
		/// AleaRoleSettingHistoriesInstance(1001) - does not work !!!
		/// </para>
		/// </summary>
		/// <value>The runtime object of AleaRoleSetting - stamping based upon timestamp</value>
		public AleaRoleSettingHistory this[DateTime Index]{
		   get{
				return TimeStamp(Index);
			}
		}

	   
		/// <summary>Backend: Gets the Timestamp match from the colllection base of AleaRoleSetting based indexing in the colllection</summary>
		/// <param Name="TimeStamp">The TimeStamp to be identified.</param>
		/// <returns>The runtime object of AleaRoleSetting - stamping based upon timestamp</returns>
		private AleaRoleSettingHistory TimeStamp(System.DateTime TimeStamp)	{
			AleaRoleSettingHistory Obj = null;
			AleaRoleSettingHistoriesEnumerator iter = GetEnumerator();
			while (iter.MoveNext()) {
				Obj = iter.Current;
				if (Obj != null) {
					// The match is on exact DateTime equality, so a time that differs by any tick
					// is not found.
					if (Obj.StampTime.Equals(TimeStamp)){
						return Obj;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Walks every member instead of using the version key, and returns the first whose
		/// StampVersion equals Version, or null.
		/// </summary>
		public AleaRoleSettingHistory GetHistoryByVersion(int Version){
			AleaRoleSettingHistory Obj = null;
			AleaRoleSettingHistoriesEnumerator iter = GetEnumerator();
			while (iter.MoveNext()) {
				Obj = iter.Current;
				if (Obj.StampVersion == Version) {
					return Obj;
				}
			}
			return null;
		}


		protected internal AleaRoleSettingHistory CreateMember(DataRow dr) {
			// A history member is bound to the root and parent given to Init; the row supplies
			// only the stamp data.
			AleaRoleSettingHistory tempAleaRoleSettingHistory = m_Root.Factory.CreateAleaRoleSettingHistory(m_Root, m_Parent);
			if (tempAleaRoleSettingHistory != null) {
				tempAleaRoleSettingHistory.RefreshStamp(dr);
			}
			return tempAleaRoleSettingHistory;
		}
	
		///<summary>
		/// This class is a help to process enumerations instances of AleaRoleSettingHistory.
		///<example>
		/// AleaRoleSettingHistoriesEnumerator iter = primary.GetEnumerator();
		/// while (iter.MoveNext()) {
		/// 	iter.Current.GetType().ToString() ;
		/// }
		/// </example>
		///</summary>
		public class AleaRoleSettingHistoriesEnumerator {
			private IEnumerator baseEnumerator;
		
			public AleaRoleSettingHistoriesEnumerator(IEnumerator baseEnum)	{
				baseEnumerator = baseEnum;
			}
		
			/// <summary>
			///  Nothing special here, encapsulates the IEnumerator.MoveNext method.
			/// </summary>
			public bool MoveNext(){
				return baseEnumerator.MoveNext();
			}

			public AleaRoleSettingHistory Current
			{
				get
				{
					object entry = baseEnumerator.Current;
					return (AleaRoleSettingHistory) ((DictionaryEntry) entry).Value;
				}
			}
			/// <summary>
			///  Nothing special here, encapsulates the IEnumerator.Reset method.
			/// </summary>
			/// <remarks>Resets the RAM table value avoiding that consumers must know about the midst of IEnumerator stuff </remarks>
			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}	
	}

}
