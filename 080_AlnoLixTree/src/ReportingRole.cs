/*
 * A role record maps the ID, IDProjectOrModel, Name, Description and ChildOrder columns into
 * fields in RefreshMember and writes them back into a row array in UpdateMember. Three child
 * collections (settings, authorization objects and permissions) are created on first read,
 * filtered on IDRole, and the refresh, unload and save overrides act only on those already
 * created. The Reporting property resolves the owning object by IDProjectOrModel, first from the
 * root cache and otherwise through a Reportings collection filtered on that ID. Each setter calls
 * OnAccess when the root allows it, checks CanChange, then calls SetChanged.
 */
namespace AlnoLix.Tree {
	/// <remarks/>
	public class ReportingRole : DataObjectBase {
		internal const string  CLASSNAME = "ReportingRole";

		/// <summary>
		/// OBJECT_TYPE differs from CLASSNAME, and both ObjectType() and the static ObjectName()
		/// return it.
		/// </summary>
		internal	const string  OBJECT_TYPE = "ProjectOrModelRole";
		internal	const bool    OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names drive RefreshMember, UpdateMember, DataMembers and the static
		/// Property_ accessors.
		/// </summary>
		internal  const string  MEMBER_ID = "ID";
		internal	const string  MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal	const string  MEMBER_NAME = "Name";
		internal	const string  MEMBER_DESCRIPTION = "Description";
		internal	const string  MEMBER_CHILDORDER = "ChildOrder";

		System.Guid m_ID;
		System.Guid m_IDProjectOrModel;
		string m_Name = string.Empty;
		string m_Description;
		/// <summary>
		/// UpdateMember writes DBNull for this value whenever its Null flag is set, and Clear and
		/// RefreshMember reset it with SetNull.
		/// </summary>
		DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue,false);


		/// <remarks/>
		public static string Property_ID {
			get {
				return MEMBER_ID;
			}
		}
		/// <remarks/>
		public static string Property_IDProjectOrModel {
			get {
				return MEMBER_IDPROJECTORMODEL;
			}
		}
		/// <remarks/>
		public static string Property_Name {
			get {
				return MEMBER_NAME;
			}
		}
		/// <remarks/>
		public static string Property_Description {
			get {
				return MEMBER_DESCRIPTION;
			}
		}
		/// <remarks/>
		public static string Property_ChildOrder {
			get {
				return MEMBER_CHILDORDER;
			}
		}
		#region "Constructor"
		protected internal ReportingRole(DataCollectionBase Parent,bool ReadOnly):base(Parent,ReadOnly) {}
		#endregion /*"Constructor"*/

		/// <remarks/>
		public override System.Guid	 Identification() {
			return m_ID;
		}

		/// <summary>
		/// This overload only replaces m_ID and does not call SetChanged.
		/// </summary>
		internal override void		 Identification(System.Guid ID) {
			m_ID = ID;
		}

		internal override string	 IdentificationColumn() {
			return ReportingRole.MEMBER_ID;
		}
		internal override bool		 IsSsoMember() {
			return ReportingRole.OBJECTGROUP_SSO;
		}
		internal override bool		 MultipleParentType() {
			return true;
		}
		/// <remarks/>
		public override string IdentificationName() {
			// The role's display identification is its Name, read after OnAccess.
			OnAccess();
			return m_Name;
		}

		/// <remarks/>
		public override string ObjectType() {
			return ReportingRole.OBJECT_TYPE;
		}
		/// <remarks/>
		public static string ObjectName() {
			return ReportingRole.OBJECT_TYPE;
		}

		internal override System.Collections.Specialized.StringCollection DataMembers() {
			// The five columns are listed in the same order as the MEMBER_ constants.
			return new System.Collections.Specialized.StringCollection() {MEMBER_ID,MEMBER_IDPROJECTORMODEL,MEMBER_NAME,MEMBER_DESCRIPTION,MEMBER_CHILDORDER} ;
		}

		#region "Collections"

		ReportingRoleSettings m_ReportingRoleSettings;
		ReportingRoleAuthorizationObjects m_RoleAuthorizationObjects;
		ReportingRolePermissions m_RolePermissions;

		protected override void	RefreshCollections() {

			// Every child collection is filtered on this ID, so with an empty ID there is nothing
			// to refresh.
			if (this.ID == System.Guid.Empty) 
				return;

			// Only collections already created are refreshed, so collections that were never read
			// stay unloaded.
			if (m_ReportingRoleSettings != null)
				m_ReportingRoleSettings.ForceRefresh();

			if (m_RoleAuthorizationObjects != null)
				m_RoleAuthorizationObjects.ForceRefresh();

			if (m_RolePermissions != null)
				m_RolePermissions.ForceRefresh();
		}

		#endregion "Collections"

		protected override bool MakeNameUnique() {
			return false;
		}

		#region "Property Overrides"

		#endregion /*"Property Overrides"*/

		#region "Methods"

		/// <summary>
		/// m_ID is not reset here. Dropping the collection references makes the next getter build
		/// them again.
		/// </summary>
		protected internal override void Clear() {
			base.Clear();
			m_IDProjectOrModel = System.Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_ChildOrder.SetNull();

			m_ReportingRoleSettings = null;
			m_RoleAuthorizationObjects = null;
			m_RolePermissions = null;
		}
		/// <summary>
		/// Lazy loading is off, which fits the empty LoadLazy body below.
		/// </summary>
		internal override bool SupportLazyLoading() {
			return false;
		}

		internal override void RefreshMember(System.Data.DataRow dr) {
			// The GUID columns are converted from their string form. A DBNull Description becomes
			// null.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull)) {
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else {
				m_Description = null;
			}

			if (!(dr[MEMBER_CHILDORDER] is System.DBNull)) 
				m_ChildOrder.Value = System.Convert.ToDouble(dr[MEMBER_CHILDORDER]);
			else 
				m_ChildOrder.SetNull();
		}
	
		/// <summary>
		/// Array positions come from looking up each column by name, so the array follows the
		/// table's column order rather than the order of the constants.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr) {
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			if (m_ChildOrder.Null) 
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = System.DBNull.Value;
			else 
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = m_ChildOrder.Value;
		}

		protected override void UpdateMemberFinished() {

		}

		protected override void LoadLazy(System.Data.DataRow dr, bool refresh) {
			if (this.IsValid) 
			{
			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive) {
			// Lazy properties are released only for child collections, and only when the call is
			// recursive.
			if (recursive) {
				if (m_ReportingRoleSettings != null)
					m_ReportingRoleSettings.UnloadLazyProperties(true);
				if (m_RoleAuthorizationObjects != null)
					m_RoleAuthorizationObjects.UnloadLazyProperties(true);
				if (m_RolePermissions != null)
					m_RolePermissions.UnloadLazyProperties(true);
			}			
		}

		/// <summary>
		/// Save order is the role itself (only when checked out or new), then authorization
		/// objects, then settings (only when recursive), then permissions. The first false result
		/// stops the chain; for example, a failed role Update saves no children. An invalid role
		/// returns true without saving anything.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
			if (IsValid) {
				if (IsCheckedout || IsNew) {
					if (!Update(throwException)) return false;
				}

					if (m_RoleAuthorizationObjects != null)
						if (!m_RoleAuthorizationObjects.UpdateChilds(recursive,throwException)) return false;
					if (recursive && m_ReportingRoleSettings != null)
						if (!m_ReportingRoleSettings.UpdateChilds(recursive,throwException)) return false;
					if (m_RolePermissions != null)
						if (!m_RolePermissions.UpdateChilds(recursive,throwException)) return false;
			}
			return true;
		}

		#endregion /*"Methods"*/

		#region "Members"
		/// <summary>
		/// Unlike Name and Description, this getter returns the field without calling OnAccess.
		/// </summary>
		public System.Guid ID 
{ get { return m_ID; }
		}
		/// <remarks/>
		public ReportingRoles Parent 
{ get { OnAccess(); return (ReportingRoles)m_Parent; }
		}

		/// <remarks/>
		public ReportingRoleHistories History 
{ get { ReportingRoleHistories historyMembers;
				// Each read creates a new histories collection through the factory, and the result
				// is not cached.
				historyMembers = this.Root().Factory.CreateReportingRoleHistories(this.Root(),this);
				return historyMembers; }
		}

		/// <remarks/>
		public System.Guid ReportingID 
{ get { return m_IDProjectOrModel; }
			internal set { m_IDProjectOrModel = value; }
		}

		/// <remarks/>
		public AlnoLix.Tree.Reporting Reporting 
{ get { if (m_IDProjectOrModel != System.Guid.Empty) { 
						// A cached object with this ID is used only if it is a Reporting.
						// Otherwise a fresh collection is loaded with an ID filter that uses the
						// upper-case GUID, and the result is taken from it.
						ITreeBase obj = this.Root().Cache.GetObject(m_IDProjectOrModel); 
						if (obj is Reporting)return (Reporting)obj; 
						else { AlnoLix.Tree.Reportings collection = this.Root().Factory.CreateReportings(null,IsReadOnly); 
							collection.Init(WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'"); 
							return collection[m_IDProjectOrModel]; } } 
					else throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Reporting"); }
			set { if (this.Root().AllowSetterToRefreshMember) OnAccess(); 
					// The new owner must be non-null and belong to the same Root; otherwise an
					// exception is thrown before SetChanged is reached.
					if (CanChange(true)) { if (value != null) { if (this.Root() == value.Root()) m_IDProjectOrModel = value.Identification(); else throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID,value.Root().CosID); } else throw new AlnoLix.Tools.DWCoreEmptyArgumentException("Reporting"); SetChanged(); } }
		}

		/// <remarks/>
		public string Name 
{ get { OnAccess(); return m_Name; }
			set { if (this.Root().AllowSetterToRefreshMember) OnAccess(); 
					if (CanChange(true)) { m_Name = value; SetChanged(); } }
		}

		/// <remarks/>
		public string Description 
{ get { OnAccess(); return m_Description; }
			set { if (this.Root().AllowSetterToRefreshMember) OnAccess(); 
					if (CanChange(true)) { m_Description = value; SetChanged(); } }
		}

		/// <remarks/>
		public DoubleValue ChildOrder 
{ get { OnAccess(); return m_ChildOrder; }
			set { if (this.Root().AllowSetterToRefreshMember) OnAccess(); 
					if (CanChange(true)) { m_ChildOrder = value; SetChanged(); } }
		}

		/// <remarks/>
		public AlnoLix.Tree.ReportingRoleSettings ReportingRoleSettings 
{ get { if (m_ReportingRoleSettings == null && this.Identification() != System.Guid.Empty)
					{ m_ReportingRoleSettings = this.Root().Factory.CreateReportingRoleSettings(this, this.IsReadOnly); m_ReportingRoleSettings.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + "IDRole='" + this.Identification().ToString().ToUpper() + "'", !IsNew); }
				// Before the role has a non-empty identification this getter returns null. Init
				// receives an IDRole filter with the upper-case GUID and !IsNew as its second
				// argument.
				return m_ReportingRoleSettings; }
		}

		/// <remarks/>
		public AlnoLix.Tree.ReportingRoleAuthorizationObjects ReportingRoleAuthorizationObjects 
{ get { if (m_RoleAuthorizationObjects == null && this.Identification() != System.Guid.Empty)
					{ m_RoleAuthorizationObjects = this.Root().Factory.CreateReportingRoleAuthorizationObjects(this, this.IsReadOnly); m_RoleAuthorizationObjects.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + "IDRole='" + this.Identification().ToString().ToUpper() + "'", !IsNew); }
				return m_RoleAuthorizationObjects; }
		}

		/// <remarks/>
		public AlnoLix.Tree.ReportingRolePermissions ReportingRolePermissions 
{ get { if (m_RolePermissions == null && this.Identification() != System.Guid.Empty)
					{ m_RolePermissions = this.Root().Factory.CreateReportingRolePermissions(this, this.IsReadOnly); m_RolePermissions.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + "IDRole='" + this.Identification().ToString().ToUpper() + "'", !IsNew); }
				return m_RolePermissions; }
		}
		#endregion
			}
}
