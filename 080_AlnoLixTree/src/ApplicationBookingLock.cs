using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree {
	#region Class ApplicationBookingLock

	///<summary>
	/// No description.
	///</summary>
	public class ApplicationBookingLock : DataObjectBase {

		#region Class Static Members

		/// <summary>
		/// These names are both column names in the row and property names in the change list, so
		/// renaming one breaks loading and saving.
		/// </summary>
		internal const string CLASSNAME = "ApplicationBookingLock";
		internal const string OBJECT_TYPE = "ApplicationBookingLock";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDAPPLICATIONBOOKINGSTORE = "IDApplicationBookingStore";
		internal const string MEMBER_YEAR = "Year";
		internal const string MEMBER_PERIOD = "Period";
		internal const string MEMBER_SCENARIO = "Scenario";
		internal const string MEMBER_COMPANY = "Company";
		internal const string MEMBER_CONSOLIDATION = "Consolidation";

		/// <summary>
		/// NOT localized.
		/// </summary>
		public static string Property_ID { get { return MEMBER_ID; } }
		/// <summary>
		/// NOT localized.
		/// </summary>
		public static string Property_IDApplicationBookingStore { get { return MEMBER_IDAPPLICATIONBOOKINGSTORE; } }
		/// <summary>
		/// NOT localized.
		/// </summary>
		public static string Property_Year { get { return MEMBER_YEAR; } }
		/// <summary>
		/// NOT localized.
		/// </summary>
		public static string Property_Period { get { return MEMBER_PERIOD; } }
		/// <summary>
		/// NOT localized.
		/// </summary>
		public static string Property_Scenario { get { return MEMBER_SCENARIO; } }
		/// <summary>
		/// NOT localized.
		/// </summary>
		public static string Property_Company { get { return MEMBER_COMPANY; } }
		/// <summary>
		/// NOT localized.
		/// </summary>
		public static string Property_Consolidation { get { return MEMBER_CONSOLIDATION; } }

		/// <summary>
		/// The list order does not matter for saving, which looks each column up by name.
		/// </summary>
		internal override StringCollection DataMembers() { 
			return new StringCollection{
				MEMBER_ID,
				MEMBER_IDAPPLICATIONBOOKINGSTORE,
				MEMBER_YEAR,
				MEMBER_PERIOD,
				MEMBER_SCENARIO,
				MEMBER_COMPANY,
				MEMBER_CONSOLIDATION
			}; 
		}

		#endregion

		#region Class Members
		private Guid m_ID;
		private Guid m_IDApplicationBookingStore;
		private int m_Year;
		private string m_Period = string.Empty;
		private string m_Scenario = string.Empty;
		private string m_Company = string.Empty;
		private string m_Consolidation = string.Empty;
		#endregion

		#region Constructor
		/// <summary>
		/// This constructor is used by the framework.
		/// </summary>
		protected internal ApplicationBookingLock(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}

		#endregion

		#region Methods

		/// <summary>
		/// Returns the database key for the object
		/// </summary>
		public override Guid Identification() { 
			return m_ID;
		}
	
		internal override void Identification(Guid ID) {
			this.m_ID=ID;
		}
	
		internal override string IdentificationColumn() {
			return MEMBER_ID;
		}

    internal override bool IsSsoMember()
    {
    		return false;
    }

		internal override bool MultipleParentType() {
			return true;
		}
		
		/// <summary>
		/// Gets a object title/name.
		/// </summary>
    	public override string IdentificationName() {
      		// Locks have no title, so an empty name is always returned.
      		return string.Empty;
		}
		/// <summary>
		/// returns the object name from the database and can be used to set the data correlating to the object type.
		/// </summary>
		public override string ObjectType() {
			return "ApplicationBookingLock";
		}

		/// <summary>
		/// returns the object name from the database and can be used to set the data correlating to the object type.
		/// </summary>
		public static string ObjectName() {
			return "ApplicationBookingLock";
		}

		/// <summary>
		/// Overridden OnRefresh operation. The object has no collections to load.
		/// </summary>
		protected override void RefreshCollections() {
		}
		
		protected override bool MakeNameUnique() {
			// Locks have no name, so there is nothing to make unique.
			return false;
		}	
		
		/// <summary>
		/// Clears cached values.
		/// </summary>
		protected internal override void Clear() {
			// The ID is not cleared, so the object keeps its identity after Clear.
			base.Clear();
			this.m_IDApplicationBookingStore = Guid.Empty;
			this.m_Year = 0;
			this.m_Period = string.Empty;		
			this.m_Scenario = string.Empty;		
			this.m_Company = string.Empty;		
			this.m_Consolidation = string.Empty;		
		}

		internal override bool SupportLazyLoading(){ return false; }

		internal override void RefreshMember(DataRow dr) {
			// The Guid columns go through their text form before conversion.
			this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			this.m_IDApplicationBookingStore = DWConvertion.ToGuid(dr[MEMBER_IDAPPLICATIONBOOKINGSTORE].ToString());
			this.m_Year = Convert.ToInt32(dr[MEMBER_YEAR]);
			// Direct string casts throw on a database null, so these text columns must never be
			// null in the row.
			this.m_Period = (string) dr[MEMBER_PERIOD];
			this.m_Scenario = (string) dr[MEMBER_SCENARIO];
			this.m_Company = (string) dr[MEMBER_COMPANY];
			this.m_Consolidation = (string) dr[MEMBER_CONSOLIDATION];
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr) {
				// Each value is placed by its column's position; a column missing from the table
				// gives index -1 and throws.
				arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
				arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGSTORE)] = m_IDApplicationBookingStore;
				arr[dt.Columns.IndexOf(MEMBER_YEAR)] = m_Year;
				arr[dt.Columns.IndexOf(MEMBER_PERIOD)] = m_Period;		
				arr[dt.Columns.IndexOf(MEMBER_SCENARIO)] = m_Scenario;		
				arr[dt.Columns.IndexOf(MEMBER_COMPANY)] = m_Company;		
				arr[dt.Columns.IndexOf(MEMBER_CONSOLIDATION)] = m_Consolidation;		
		}

		protected override void UpdateMemberFinished() {}
		
		/// <summary>
		/// Makes sure that all lazyloaded properties are loaded.
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh) {
			if (IsValid) {;}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive) {
    	    return;
    	}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
			// if null return true so the system doesn't think that there were a problem when there wasn't
			if (IsValid)	{
				// Only new or checked-out locks are written; others count as successfully saved
				// without touching the database.
				if (IsCheckedout||IsNew)
					if (!Update(throwException)) 
						return false;
			}
			return true;
		}

		#endregion

		#region Object Property Interface

		/// <summary>
		/// This property has the following database properties.<br>IsRequired: True</br><br>IsPrimaryKey: True</br><br>Type: Guid</br><br>Size: 0</br><br>Scale: 0</br>
		/// </summary>
		public Guid ID {
			get {
				return m_ID;
			}
		}
		/// <summary>
		/// This is a reference to the parent collection object
		/// </summary>
		public ApplicationBookingLocks Parent {
			get {
				OnAccess();	
				return (ApplicationBookingLocks) this.m_Parent;
			}
		}

		/// <summary>
		/// This property has the following database properties.<br>IsRequired: False</br><br>Type: Guid</br><br>Size: 0</br><br>Scale: 0</br>
		/// </summary>
		public Guid IDApplicationBookingStore {
			get {
				OnAccess();	

				return m_IDApplicationBookingStore;
			}
			set {
				// Accessing setters should not refresh
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();	

				// When the root refuses changes, the value is silently dropped and the lock stays
				// unchanged.
				if (CanChange(true)) { // checks to see if root is ok to make changes,bypassiscloning is if no lock is required
					m_IDApplicationBookingStore = value;

					SetChanged();
				}
			}
		}

		///<summary>
		/// Gets IDApplicationBookingStore from the cache or the database.
		/// </summary>
		public ApplicationBookingStore ApplicationBookingStore {
      		get {
        		// An empty store ID means no store, so null is returned without a database call.
        		if (m_IDApplicationBookingStore!=Guid.Empty) {
          			ITreeBase item = this.Root().Cache.GetObject(m_IDApplicationBookingStore);
	          		if (item is ApplicationBookingStore) 
						return (ApplicationBookingStore) item;
	          		else {
	          			// On a cache miss a throwaway collection is filtered to the one ID and
	          			// loaded, so each call can hit the database.
	          			ApplicationBookingStores col =this.Root().Factory.CreateApplicationBookingStores(null, IsReadOnly);
						col.Init(DataObjectBase.WC_PREFIX+"ID='"+m_IDApplicationBookingStore.ToString().ToUpper()+"'");
						return col[m_IDApplicationBookingStore];
					}
        		}
        		return null;
			}
		}

		/// <summary>
		/// This property has the following database properties.<br>IsRequired: True</br><br>Type: Int32</br><br>Size: 0</br><br>Scale: 0</br>
		/// </summary>
		public Int32 Year {
			get {
				OnAccess();	

				return m_Year;
			}
			set {
				// Accessing setters should not refresh
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();	

				if (CanChange(true)) { // checks to see if root is ok to make changes,bypassiscloning is if no lock is required
					m_Year = value;

					SetChanged();
				}
			}
		}
		/// <summary>
		/// This property has the following database properties.<br>IsRequired: True</br><br>Type: String</br><br>Size: 0</br><br>Scale: 0</br>
		/// </summary>
		public string Period {
			get {
				OnAccess();	

				return m_Period;
			}
			set {
				// Accessing setters should not refresh
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();	

				if (CanChange(true)) { // checks to see if root is ok to make changes,bypassiscloning is if no lock is required
					m_Period = value;

					SetChanged();
				}
			}
		}
		/// <summary>
		/// This property has the following database properties.<br>IsRequired: True</br><br>Type: String</br><br>Size: 0</br><br>Scale: 0</br>
		/// </summary>
		public string Scenario {
			get {
				OnAccess();	

				return m_Scenario;
			}
			set {
				// Accessing setters should not refresh
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();	

				if (CanChange(true)) { // checks to see if root is ok to make changes,bypassiscloning is if no lock is required
					m_Scenario = value;

					SetChanged();
				}
			}
		}
		/// <summary>
		/// This property has the following database properties.<br>IsRequired: True</br><br>Type: String</br><br>Size: 0</br><br>Scale: 0</br>
		/// </summary>
		public string Company {
			get {
				OnAccess();	

				return m_Company;
			}
			set {
				// Accessing setters should not refresh
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();	

				if (CanChange(true)) { // checks to see if root is ok to make changes,bypassiscloning is if no lock is required
					m_Company = value;

					SetChanged();
				}
			}
		}
		/// <summary>
		/// This property has the following database properties.<br>IsRequired: True</br><br>Type: String</br><br>Size: 0</br><br>Scale: 0</br>
		/// </summary>
		public string Consolidation {
			get {
				OnAccess();	

				return m_Consolidation;
			}
			set {
				// Accessing setters should not refresh
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();	

				if (CanChange(true)) { // checks to see if root is ok to make changes,bypassiscloning is if no lock is required
					m_Consolidation = value;

					SetChanged();
				}
			}
		}
		#endregion

		#region Member Collections
		/// <summary>
		/// Gets a ApplicationBookingLockHistories instance. Use this object get the historic values for the object.
		/// </summary>
		public ApplicationBookingLockHistories History {
			get {
				// Each access builds a new history list, so repeated calls reload from the
				// database.
				return this.Root().Factory.CreateApplicationBookingLockHistories(this.Root(), this);
			}
		}

		#endregion
	}
	#endregion

}
