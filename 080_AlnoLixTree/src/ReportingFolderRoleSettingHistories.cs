using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tools;
using AlnoLix.Tree;
namespace AlnoLix.Tree {
	/// <summary>
	/// Versions of the parent folder role setting, keyed by StampVersion and loaded once when the
	/// collection is empty.
	/// </summary>
	public class ReportingFolderRoleSettingHistories : DictionaryBase
	{
		#region Init related
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#region Construction
		internal ReportingFolderRoleSettingHistories(){
			// The collection uses itself as its dictionary, so Count and the enumeration see the
			// same entries.
			m_diction = this;
		}
		#endregion
		
		#region Public properties

		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		public void Clear()
		{
		}
		
		
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null) {
				m_Parent = Parent;
			}
			this.InitializeCollection();
		}
		
		protected virtual bool InitializeCollection() {
			// Loads only when the collection is empty. A second Init call on a filled collection
			// reads nothing and does not refresh it.
			if (Count==0)
			{
				GetMembers();
				return true;
			}
			return false;
		}		
		
		
		private void GetMembers() {
			try {
			   // Needs a non-null parent; the history rows are selected by the parent's type and
			   // upper-case id.
			   DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
			   ReportingFolderRoleSettingHistory obj;
				foreach (DataRow dr in dt.Rows) {
					obj = CreateMember(dr);
					if (obj!=null){
						AddMemberToCollection(obj);	
					}
				}
			} catch (Exception ex) {
				throw ex;
			}
		}
		#endregion
		
		#region Internal functions
		internal void AddMemberToCollection(ReportingFolderRoleSettingHistory Obj) {
			// StampVersion is the key, so two rows with the same version throw on Add.
			m_diction.Add(Obj.StampVersion,Obj);
		}
		#endregion
		#endregion
		#region indexers
		#region indexer: Index

		/// <summary>
		/// Index for access through an array indexer. The array indexes starts at 0 and this collection supports sorted.
		/// </summary>
		/// <param name="index">The index is the position within the collection starting with the index 0.</param>
		/// <returns>ReportingFolderRoleSettingHistory</returns>
		public ReportingFolderRoleSettingHistory this[int index] {
			// The position follows the enumeration order of the base dictionary; an index out of
			// range returns null.
			get { 
				int i = -1;
				ReportingFolderRoleSettingHistory tmp=null;
				ReportingFolderRoleSettingHistories.ReportingFolderRoleSettingHistoriesEnumerator myEnumerator = this.GetEnumerator();
				while (myEnumerator.MoveNext()) {
					i += 1;
					tmp=myEnumerator.Current;
					if (i == index) {
						return tmp;
					}
				}
				return null;
			}
		}

		private new ReportingFolderRoleSettingHistories.ReportingFolderRoleSettingHistoriesEnumerator GetEnumerator() {
			return new ReportingFolderRoleSettingHistories.ReportingFolderRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}
		#endregion

	
		#region indexer: TimeStamp

		/// <summary>
		/// Index for access to specific timestamps (if this collection supports timestamps).
		/// </summary>
		/// <param name="Index">The timestamp of the version of this object instance.</param>
		/// <returns>ReportingFolderRoleSettingHistory</returns>
		public ReportingFolderRoleSettingHistory this[DateTime Index]
		{
			get {
			    return this.TimeStamp(Index);
			}
		}
		#endregion
	    #endregion
		
		#region Public methods
		#region ReportingFolderRoleSettingHistories TimeStamp(DateTime TimeStamp)
        /// <summary>
		/// Returns a historical version of this object instance referenced by a timestamp.
		/// </summary>
		/// <param name="TimeStamp">The timestamp of the version of this object instance.</param>
		/// <returns>ReportingFolderRoleSettingHistory</returns>
		private ReportingFolderRoleSettingHistory TimeStamp(DateTime TimeStamp) {
			ReportingFolderRoleSettingHistory obj = null;
			ReportingFolderRoleSettingHistories.ReportingFolderRoleSettingHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) {
				obj = enumerator.Current;
				if (obj!=null) {
					// Only an exact timestamp match is returned; the nearest earlier version is
					// not looked up.
					if (obj.StampTime.Equals(TimeStamp)) {
						return obj;
					}
				}
			}
			return null;
		}
        #endregion
        #region <Table> GetHistoryByVersion(int Version)
        /// <summary>
		/// Get's a version of the referenced by this class instance.
		/// </summary>
		/// <param name="Version">The version of the referenced table.</param>
		/// <returns>ReportingFolderRoleSettingHistory</returns>
        public ReportingFolderRoleSettingHistory GetHistoryByVersion(int Version){
			ReportingFolderRoleSettingHistory obj = null;
			ReportingFolderRoleSettingHistories.ReportingFolderRoleSettingHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) {
				obj = enumerator.Current;
				
				// There is no null check here, so a null entry would throw.
				if (obj.StampVersion == Version) {
					return obj;
				}
			}
			return null;
		}
		#endregion
		#endregion

		#region Protected methods
		protected internal ReportingFolderRoleSettingHistory CreateMember(DataRow dr) {
			ReportingFolderRoleSettingHistory obj = m_Root.Factory.CreateReportingFolderRoleSettingHistory(m_Root, m_Parent);
			if (obj != null) {
				// Only the stamp fields are filled from the row here.
				obj.RefreshStamp(dr);
			}
			return obj;
		}
		#endregion
		
		#region Clip
		
		#region Enumerators
		public class ReportingFolderRoleSettingHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ReportingFolderRoleSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingFolderRoleSettingHistory  Current
			{
				get
				{
					object obj;
					obj = baseEnumerator.Current;
					DictionaryEntry entry = (DictionaryEntry)obj;
					return (ReportingFolderRoleSettingHistory)entry.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		#endregion
	}
}
