namespace AlnoLix.Tree 
{
/// <remarks/>
public class ReportingReportVariableVarHistories:System.Collections.DictionaryBase {
	
	private System.Collections.IDictionary m_diction;
	private Root m_Root = null;
	private DataObjectBase m_Parent = null;


	/// <summary>
	/// The dictionary view of the base is kept in a field so lookups by version key go through the
	/// IDictionary interface.
	/// </summary>
	internal ReportingReportVariableVarHistories() {
		m_diction = this;
	}

	/// <remarks/>
	public bool Contains(long key) {
		// Keys are int stamp versions, so a long key is looked up as the matching int key.
		return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
	}

	/// <remarks/>
	public new void Clear() {}

	/// <remarks/>
	public void Init(AlnoLix.Tree.Root root, DataObjectBase Parent) {
		m_Root = root;
		if (Parent != null)
			m_Parent = Parent;


		InitializeCollection();
	}

	/// <remarks/>
	protected virtual bool InitializeCollection() {
		// Members are loaded only on the first Init; later Init calls with another parent keep the
		// old entries.
		if (Count == 0) {
			GetMembers();
			return true;
		}
		return false;

	}

	private void GetMembers() {
		try {
			// Requires a non-null parent; with none, this throws a NullReferenceException that is
			// rethrown with its stack trace reset.
			System.Data.DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
			ReportingReportVariableVarHistory obj;
			foreach (System.Data.DataRow dr in table.Rows) {

				obj = this.CreateMember(dr);
				if (obj != null) {
					AddMemberToCollection(obj);
				}
			}
		}
		catch (System.Exception e) {
			throw e;
		}

	}

	internal void AddMemberToCollection(AlnoLix.Tree.ReportingReportVariableVarHistory Obj) {
		// Two rows with the same StampVersion make Add throw and abort loading the rest.
		m_diction.Add(Obj.StampVersion,Obj);
	}

	/// <remarks/>
	/// <summary>Provides index-based access as an alternative to the standard Hashtable access.
	/// ( WARNING: The Index will always change when you add/remove items so be sure to call this Index after every Add()/Remove() )
	/// </summary>
	public ReportingReportVariableVarHistory  this[int index]	{
		get {			
			int i=-1;
			ReportingReportVariableVarHistory tmp=null;
			ReportingReportVariableVarHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext() ) {
				++i;
				tmp = enumerator.Current;
				// Position follows hashtable enumeration order, not version or time order;
				// out-of-range indexes return null.
				if(i==index)
					return tmp;
			}
			return null;
		}
	}

	/// <remarks/>
	private new ReportingReportVariableVarHistoriesEnumerator GetEnumerator() {
		return new ReportingReportVariableVarHistoriesEnumerator(base.GetEnumerator());
	}

	/// <remarks/>
	/// <summary>Provides index-based access as an alternative to the standard Hashtable access.
	/// ( WARNING: The Index will always change when you add/remove items so be sure to call this Index after every Add()/Remove() )
	/// </summary>
	public ReportingReportVariableVarHistory  this[System.DateTime Index]	{
		get {			
			return this.TimeStamp(Index);
		}
	}
	/// <remarks/>
	private ReportingReportVariableVarHistory TimeStamp(System.DateTime TimeStamp) {
		ReportingReportVariableVarHistory tmp = null;
		ReportingReportVariableVarHistoriesEnumerator enumerator = GetEnumerator();
		while(enumerator.MoveNext() ) {
			tmp = enumerator.Current;
			if (tmp != null) {
				// Needs an exact DateTime match including ticks; the first match in enumeration
				// order wins and no match gives null.
				if (tmp.StampTime.Equals(TimeStamp)) {
					return tmp;
				}
			}
		}
		return null;
	}

	/// <remarks/>
	public ReportingReportVariableVarHistory GetHistoryByVersion(int Version) {
		ReportingReportVariableVarHistory tmp = null;
		ReportingReportVariableVarHistoriesEnumerator enumerator = GetEnumerator();
		while(enumerator.MoveNext() ) {
			tmp = enumerator.Current;
			if (tmp.StampVersion == Version) {
				return tmp;
			}
		}
		return null;
	}

	/// <remarks/>
	protected internal ReportingReportVariableVarHistory CreateMember(System.Data.DataRow dr) {
		ReportingReportVariableVarHistory obj = m_Root.Factory.CreateReportingReportVariableVarHistory(m_Root, m_Parent);
		if (obj != null) {
			obj.RefreshStamp(dr);
		}
		return obj;
	}

	/// <remarks/>
	public class ReportingReportVariableVarHistoriesEnumerator{
		private System.Collections.IEnumerator baseEnumerator;
  
		/// <remarks/>
		public ReportingReportVariableVarHistoriesEnumerator(System.Collections.IEnumerator baseEnum) {
			baseEnumerator = baseEnum;
		}
		/// <remarks/>
		public bool MoveNext() { 
			return baseEnumerator.MoveNext();
		}
 
		/// <remarks/>
		public ReportingReportVariableVarHistory Current { get{
					 object value = baseEnumerator.Current;
					 return (ReportingReportVariableVarHistory)((System.Collections.DictionaryEntry)value).Value;
				 }
		}

		/// <remarks/>
		public void Reset() {
			baseEnumerator.Reset();
		}
	}} // class ReportingReportVariableVarHistories
} // namespace AlnoLix.Tree
