namespace AlnoLix.Tree 
{

/// <remarks/>
public class ReportingPOVLayoutHistories:System.Collections.DictionaryBase {
	
	private System.Collections.IDictionary m_diction;
	private Root m_Root = null;
	private DataObjectBase m_Parent = null;


	/// <remarks/>
	internal ReportingPOVLayoutHistories() {
		// Same layout as the other history collections: members are keyed by StampVersion and the
		// collection is read-only after loading.
		m_diction = this;
	}

	/// <remarks/>
	public bool Contains(long key) {
		return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
	}

	/// <remarks/>
	public new void Clear() {
	}

	/// <remarks/>
	public void Init(AlnoLix.Tree.Root root, DataObjectBase Parent) {
		m_Root = root;
		if (Parent != null)
			m_Parent = Parent;


		InitializeCollection();
	}


	/// <remarks/>
	protected virtual bool InitializeCollection() {
		// Members are fetched only while the collection is empty, so a second Init does not reload
		// or change the parent's history.
		if (Count == 0) {
			GetMembers();
			return true;
		}
		return false;

	}

	private void GetMembers() {
		try {
			// Fails with a NullReferenceException when Init was given no parent; the rethrow
			// resets the stack trace.
			System.Data.DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
			ReportingPOVLayoutHistory obj;
			foreach (System.Data.DataRow dr in table.Rows) {

				obj = this.CreateMember(dr);
				if (obj != null) {
					this.AddMemberToCollection(obj);
				}
			}
		}
		catch (System.Exception e) {
			throw e;
		}

	}

	internal void AddMemberToCollection(AlnoLix.Tree.ReportingPOVLayoutHistory Obj) {
		// A duplicate StampVersion throws here and stops loading the remaining rows.
		m_diction.Add(Obj.StampVersion,Obj);
	}

	/// <remarks/>
	/// <summary>Provides index-based access as an alternative to the standard Hashtable access.
	/// ( WARNING: The Index will always change when you add/remove items so be sure to call this Index after every Add()/Remove() )
	/// </summary>
	public ReportingPOVLayoutHistory  this[int index]	{
		get {			
			int i=-1;
			ReportingPOVLayoutHistory tmp=null;
			ReportingPOVLayoutHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext() ) {
				++i;
				tmp = enumerator.Current;
				// Index counts over hashtable order, so index 0 is not necessarily the oldest or
				// newest version.
				if(i==index)
					return tmp;
			}
			return null;
		}
	}

	/// <remarks/>
	private new ReportingPOVLayoutHistoriesEnumerator GetEnumerator() {
		return new ReportingPOVLayoutHistoriesEnumerator(base.GetEnumerator());
	}

	/// <remarks/>
	/// <summary>Provides index-based access as an alternative to the standard Hashtable access.
	/// ( WARNING: The Index will always change when you add/remove items so be sure to call this Index after every Add()/Remove() )
	/// </summary>
	public ReportingPOVLayoutHistory  this[System.DateTime Index]	{
		get {			
			return this.TimeStamp( Index);
		}
	}
	/// <remarks/>
	private ReportingPOVLayoutHistory TimeStamp(System.DateTime TimeStamp) {
		ReportingPOVLayoutHistory tmp = null;
		ReportingPOVLayoutHistoriesEnumerator enumerator = GetEnumerator();
		while(enumerator.MoveNext() ) {
			tmp = enumerator.Current;
			if (tmp != null) {
				// Exact tick comparison; a time rounded by storage or display will not match and
				// yields null.
				if (tmp.StampTime.Equals(TimeStamp)) {
					return tmp;
				}
			}
		}
		return null;
	}

	/// <remarks/>
	public ReportingPOVLayoutHistory GetHistoryByVersion(int Version) {
		ReportingPOVLayoutHistory tmp = null;
		ReportingPOVLayoutHistoriesEnumerator enumerator = GetEnumerator();
		while(enumerator.MoveNext() ) {
			tmp = enumerator.Current;
			// Unlike the time lookup, a null member here would throw, which holds as long as only
			// non-null members are added.
			if (tmp.StampVersion == Version) {
				return tmp;
			}
		}
		return null;
	}

	/// <remarks/>
	protected internal ReportingPOVLayoutHistory CreateMember(System.Data.DataRow dr) {
		ReportingPOVLayoutHistory obj = m_Root.Factory.CreateReportingPOVLayoutHistory(m_Root, m_Parent);
		if (obj != null) {
			obj.RefreshStamp(dr);
		}
		return obj;
	}

	/// <remarks/>
	public class ReportingPOVLayoutHistoriesEnumerator{
		private System.Collections.IEnumerator baseEnumerator;
  
		/// <remarks/>
		public ReportingPOVLayoutHistoriesEnumerator(System.Collections.IEnumerator baseEnum) {
			baseEnumerator = baseEnum;
		}
		/// <remarks/>
		public bool MoveNext() { 
			return baseEnumerator.MoveNext();
		}
 
		/// <remarks/>
		public ReportingPOVLayoutHistory Current { get{
					 object value = baseEnumerator.Current;
					 return (ReportingPOVLayoutHistory)((System.Collections.DictionaryEntry)value).Value;
				 }
		}

		/// <remarks/>
		public void Reset() {
			baseEnumerator.Reset();
		}
	}} // class ReportingPOVLayoutHistories

/// <remarks/>
public class ReportingHistories:System.Collections.DictionaryBase {
	
	private System.Collections.IDictionary m_diction;
	private Root m_Root = null;
	private DataObjectBase m_Parent = null;


	/// <remarks/>
	internal ReportingHistories() {
		m_diction = this;
	}

	/// <remarks/>
	public bool Contains(long key) {
		return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
	}

	/// <remarks/>
	public new void Clear() {
	}

	/// <remarks/>
	public void Init(AlnoLix.Tree.Root root, DataObjectBase Parent) {
		m_Root = root;
		if (Parent != null)
			m_Parent = Parent;


		InitializeCollection();
	}


	/// <remarks/>
	protected virtual bool InitializeCollection() {
		// The load happens once per instance; a later Init with a different parent keeps the first
		// parent's history.
		if (Count == 0) {
			GetMembers();
			return true;
		}
		return false;

	}

	private void GetMembers() {
		try {
			// The parent's ID is passed upper-cased as a string, the same format the tree uses in
			// its filters.
			System.Data.DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
			ReportingHistory obj;
			foreach (System.Data.DataRow dr in table.Rows) {

				obj = this.CreateMember(dr);
				if (obj != null) {
					this.AddMemberToCollection(obj);
				}
			}
		}
		catch (System.Exception e) {
			throw e;
		}

	}

	internal void AddMemberToCollection(AlnoLix.Tree.ReportingHistory Obj) {
		// Entries are keyed by version, so Contains(long) and GetHistoryByVersion find the same
		// members.
		m_diction.Add(Obj.StampVersion,Obj);
	}

	/// <remarks/>
	/// <summary>Provides index-based access as an alternative to the standard Hashtable access.
	/// ( WARNING: The Index will always change when you add/remove items so be sure to call this Index after every Add()/Remove() )
	/// </summary>
	public ReportingHistory  this[int index]	{
		get {			
			int i=-1;
			ReportingHistory tmp=null;
			ReportingHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext() ) {
				++i;
				tmp = enumerator.Current;
				// Index lookup is a linear walk in hashtable order, costing O(n) per call.
				if(i==index)
					return tmp;
			}
			return null;
		}
	}

	/// <remarks/>
	private new ReportingHistoriesEnumerator GetEnumerator() {
		return new ReportingHistoriesEnumerator(base.GetEnumerator());
	}

	/// <remarks/>
	/// <summary>Provides index-based access as an alternative to the standard Hashtable access.
	/// ( WARNING: The Index will always change when you add/remove items so be sure to call this Index after every Add()/Remove() )
	/// </summary>
	public ReportingHistory  this[System.DateTime Index]	{
		get {			
			return this.TimeStamp( Index);
		}
	}
	/// <remarks/>
	private ReportingHistory TimeStamp(System.DateTime TimeStamp) {
		ReportingHistory tmp = null;
		ReportingHistoriesEnumerator enumerator = GetEnumerator();
		while(enumerator.MoveNext() ) {
			tmp = enumerator.Current;
			if (tmp != null) {
				// Only an exact StampTime match is found; there is no nearest-earlier lookup.
				if (tmp.StampTime.Equals(TimeStamp)) {
					return tmp;
				}
			}
		}
		return null;
	}

	/// <remarks/>
	public ReportingHistory GetHistoryByVersion(int Version) {
		ReportingHistory tmp = null;
		ReportingHistoriesEnumerator enumerator = GetEnumerator();
		while(enumerator.MoveNext() ) {
			tmp = enumerator.Current;
			if (tmp.StampVersion == Version) {
				return tmp;
			}
		}
		return null;
	}

	/// <remarks/>
	protected internal ReportingHistory CreateMember(System.Data.DataRow dr) {
		ReportingHistory obj = m_Root.Factory.CreateReportingHistory(m_Root, m_Parent);
		if (obj != null) {
			obj.RefreshStamp(dr);
		}
		return obj;
	}

	/// <remarks/>
	public class ReportingHistoriesEnumerator{
		private System.Collections.IEnumerator baseEnumerator;
  
		/// <remarks/>
		public ReportingHistoriesEnumerator(System.Collections.IEnumerator baseEnum) {
			baseEnumerator = baseEnum;
		}
		/// <remarks/>
		public bool MoveNext() { 
			return baseEnumerator.MoveNext();
		}
 
		/// <remarks/>
		public ReportingHistory Current { get{
					 object value = baseEnumerator.Current;
					 return (ReportingHistory)((System.Collections.DictionaryEntry)value).Value;
				 }
		}

		/// <remarks/>
		public void Reset() {
			baseEnumerator.Reset();
		}
	}} // class ReportingHistories

/// <remarks/>
public class ReportingFolderUserSettingHistory:HistoryBase {
	#region "Members"
	
	System.Guid m_ID;
	System.Guid m_IDFolderReport;
	System.Guid m_IDAuthorizationUser;
	System.Guid m_IDSetting;
	string m_Value;

	#endregion /*"Members"*/

	#region "Constructor"
	internal ReportingFolderUserSettingHistory(DataObjectBase Parent) : base(Parent) {}
	#endregion /*"Constructor"*/

	/// <remarks/>
	internal override void RefreshMember(System.Data.DataRow dr) {

		// ID, IDFolderReport and IDSetting are required; only IDAuthorizationUser and Value may be
		// DBNull.
		m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
		m_IDFolderReport = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDFolderReport"]);
		if (!(dr["IDAuthorizationUser"] is System.DBNull)) {
			m_IDAuthorizationUser = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationUser"]);
		}
		else {
			// A missing user is stored as Guid.Empty, so callers cannot tell a null column from an
			// empty GUID.
			m_IDAuthorizationUser = System.Guid.Empty;
		};
		m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
		if (!(dr["Value"] is System.DBNull)) {
			m_Value = (string)dr["Value"];
		}
		else {
			m_Value = null;
		};

	}


	#region "Members"

	/// <remarks/>
	public System.Guid ID
{ get { if (!Loaded) { GetMembers(); } return m_ID; }
	}

	/// <remarks/>
	public System.Guid IDFolderReport
{ get { if (!Loaded) { GetMembers(); } return m_IDFolderReport; }
	}

	/// <remarks/>
	public System.Guid IDAuthorizationUser
{ get { if (!Loaded) { GetMembers(); } return m_IDAuthorizationUser; }
	}

	/// <remarks/>
	public System.Guid IDSetting
{ get { if (!Loaded) { GetMembers(); } return m_IDSetting; }
	}

	/// <remarks/>
	public string Value
{ get { if (!Loaded) { GetMembers(); } return m_Value; }
	}
	#endregion
}
} // namespace AlnoLix.Tree
