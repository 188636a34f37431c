/*
 * Holds the stored history versions of one parent data object, keyed by version number, and loads
 * them from the database on demand. Init records the root and the parent, then triggers the load
 * only while the collection is empty, so a second Init does not add rows twice. GetMembers asks
 * the root's data layer for the parent's history rows, the root's factory turns each row into a
 * history object, and AddMemberToCollection stores it. Lookups by position, by timestamp and by
 * version all walk the same typed enumerator, which unwraps the dictionary entries.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingRolePermissionHistories : DictionaryBase
	{
		#region Konstruktoren/Destruktoren
		
		
		/// <summary>
		/// Points at this instance as IDictionary, so Add and Contains go through DictionaryBase's
		/// explicit interface members into its inner hashtable.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		
		internal ReportingRolePermissionHistories()  {
			m_diction = this;
		}

		/// <summary>
		/// The range check keeps the cast to int from wrapping. For example, a key of 4294967297
		/// would otherwise become 1 and match version 1.
		/// </summary>
		public bool Contains(long key) {
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		public new void Clear() {

		}




		#endregion // Konstruktoren/Destruktoren

		#region Serialisierung
		


		#endregion


		#region Datenbankzugriff
		
		public void Init(Root root, DataObjectBase Parent){

			m_Root = root;
			
			// A null parent leaves any earlier parent in place. GetMembers below reads the
			// parent's type and ID, so one must have been set.
			if (Parent != null ) {
				m_Parent = Parent;
			}
			
			InitializeCollection();
		}
		
		
		protected virtual bool  InitializeCollection() {
			// Loads only into an empty collection and reports whether a load happened; a filled
			// collection is returned as it is.
			if (Count == 0) {
				GetMembers();
				return true;
			}
			
			return false;
		}
		
		private void GetMembers() {
			try {
				DataTable dt = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
			
     			foreach (DataRow dr in dt.Rows) {
     				ReportingRolePermissionHistory obj = CreateMember(dr);
     				if(obj != null){
     					AddMemberToCollection(obj);
     				}
     			}
			}
			catch (Exception ex) {
				throw ex;
			}			
		}
		
		
		
		internal void AddMemberToCollection(ReportingRolePermissionHistory Obj) 
		{
			// Keyed by StampVersion. The hashtable throws when a second entry with the same
			// version is added.
			this.m_diction.Add(Obj.StampVersion , Obj);
		}
		

		#endregion

		#region Properties

		
		
		
		/// <summary>
		/// Position follows hashtable enumeration order, not version order. Index 0 returns the
		/// first entry enumerated, and a negative or too large index yields null.
		/// </summary>
		public  ReportingRolePermissionHistory this[int index] {
			get {
				int count = -1;
				ReportingRolePermissionHistory obj = null;
				ReportingRolePermissionHistoriesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					count++;
					obj = enumerator.Current;
					if(count == index){
						return obj;
					}
				}
				return null;
			}

		}


		new private ReportingRolePermissionHistoriesEnumerator  GetEnumerator() 
		{
			return new ReportingRolePermissionHistoriesEnumerator( base.GetEnumerator() );
		}
		
		
		
		public  ReportingRolePermissionHistory this[System.DateTime Index] 
		{
			get {
				return TimeStamp(Index);
			}

		}


		/// <summary>
		/// Linear search for an exact StampTime match. It returns the first such entry, or null.
		/// </summary>
		private ReportingRolePermissionHistory  TimeStamp(System.DateTime TimeStamp) 
		{
			ReportingRolePermissionHistory retval = null;
			ReportingRolePermissionHistoriesEnumerator enumerator = GetEnumerator() ;
			while(enumerator.MoveNext()) {
				retval = enumerator.Current;
				if(retval != null){
				if(retval.StampTime.Equals(TimeStamp))
					return retval;
				}
			}
			return null;
		}


		public ReportingRolePermissionHistory GetHistoryByVersion( int Version ) {
			ReportingRolePermissionHistory retval = null;
			ReportingRolePermissionHistoriesEnumerator enumerator = GetEnumerator() ;
			while(enumerator.MoveNext()) {
				retval = enumerator.Current;
				if(retval.StampVersion == Version){
					return retval;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Builds one history through the root's factory and fills it from the row. A null factory
		/// result is passed back, and GetMembers skips it.
		/// </summary>
		protected internal ReportingRolePermissionHistory CreateMember(DataRow dr) 
		{
			ReportingRolePermissionHistory retval = m_Root.Factory.CreateReportingRolePermissionHistory(m_Root, m_Parent);
			if(retval != null){
					retval.RefreshStamp(dr);
			}
			return retval;
		}


		public class ReportingRolePermissionHistoriesEnumerator
		{
			IEnumerator baseEnumerator;
			
			public ReportingRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ReportingRolePermissionHistory Current
			{
				get {
					object retval = baseEnumerator.Current;
					return (ReportingRolePermissionHistory)((DictionaryEntry)retval).Value;					
				}
			}
			public void Reset() {
				baseEnumerator.Reset();
			}
		}
		


		#endregion
	}
}
