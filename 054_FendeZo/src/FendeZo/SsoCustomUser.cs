/*
 * Represents one custom SSO user as a COM-visible data object. RefreshMember copies a DataRow's
 * columns into the private fields, and each property setter changes a field only when
 * CanChange(true) allows it, then calls SetChanged. UpdateMember writes the fields back into a row
 * array by column name. The manual-group, role and property-value collections are created lazily
 * on first access, only once the object has a non-empty ID, and are filtered by that ID.
 * UpdateWithChildCollections saves the object itself before those collections, RefreshCollections
 * refreshes the ones already created, and Clear drops them.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;

namespace FendeZo {
    /// <summary>
    /// Definition of a sso wide registered custom user
    /// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("9c916fd3-a7c7-42e8-a7e2-f842b6f28163")]
	[Description("Definition of a sso wide registered custom user")]
	[ComVisible(true)]
	public class SsoCustomUser : DataObjectBase {
		
		/// <summary>
		/// Returned by both ObjectType and the static ObjectName, so the instance name and the
		/// type-level name always match.
		/// </summary>
		internal const string OBJECT_TYPE = @"SsoCustomUser";
		internal const bool OBJECTGROUP_SSO = true;
		/// <summary>
		/// The MEMBER_ constants are column names. RefreshMember reads by them and UpdateMember
		/// writes by them, so renaming one changes both the column read and the column written.
		/// </summary>
		internal const string MEMBER_ID = @"ID";
		internal const string MEMBER_SSOTYPE = @"SSOType";
		internal const string MEMBER_NAME = @"Name";
		internal const string MEMBER_DESCRIPTION = @"Description";
		internal const string MEMBER_IDENTIFIER = @"Identifier";
		internal const string MEMBER_ACCOUNTDISABLED = @"AccountDisabled";
		internal const string MEMBER_VALIDITY = @"Validity";
		
		#region Private members
		
		/// <summary>
		/// Stays Guid.Empty until RefreshMember or Identification(Guid) sets it. While it is empty,
		/// RefreshCollections returns early and the three child-collection getters return null.
		/// </summary>
		private Guid m_ID = Guid.Empty;
		private Guid m_SSOType = Guid.Empty;
		private string m_Name = string.Empty;
		/// <summary>
		/// Description and Validity hold null rather than an empty string when their column is
		/// DBNull.
		/// </summary>
		private string m_Description = null;
		private string m_Identifier = string.Empty;
		private bool m_AccountDisabled = false;
		private string m_Validity = null;
		
		/// <summary>
		/// Cached child collections, null until their getter first runs. Clear resets them to null,
		/// so the next access recreates them.
		/// </summary>
		private SsoCustomUserManualGroups m_SsoCustomUserManualGroups = null;
		private SsoCustomUserRoles m_SsoCustomUserRoles = null;
		private SsoCustomUserPropertyValues m_SsoCustomUserPropertyValues = null;
		
		#endregion //Private members
		
		#region Constructors
		
		/// <summary>
		/// Constructor of the SsoCustomUser data object
		/// </summary>
		/// <param name="Parent">parent collection supplied to the data object by the factory</param>
		/// <param name="ReadOnly">true if the data object is read-only</param>
		protected internal SsoCustomUser(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)  {}

		#endregion //Constructor
		
		#region Virtual member control

		[ComVisible(false)]
		public override Guid Identification() { return m_ID; }
		
		internal override void Identification(Guid ID) { m_ID = ID; }
		
        internal override string IdentificationColumn() { return MEMBER_ID; }

        internal override bool IsSsoMember() { return OBJECTGROUP_SSO; }
		
		/// <summary>
		/// Unlike Identification, this calls OnAccess before returning the name.
		/// </summary>
		[ComVisible(false)]
		public override string IdentificationName() { OnAccess(); return m_Name; }
		
		[ComVisible(false)]
		public override string ObjectType() { return OBJECT_TYPE; }
		
		[ComVisible(false)]
		public static string ObjectName() { return OBJECT_TYPE; }

        internal override bool MultipleParentType() { return true; }

		protected override void RefreshCollections() {
			// ID is m_ID rendered as a string, so this test means the object has no identity yet
			// and there are no collections to refresh. Only collections that already exist are
			// forced to refresh; the others load fresh when first read.
			if (ID == Guid.Empty.ToString()) return;			
			if (m_SsoCustomUserManualGroups != null) m_SsoCustomUserManualGroups.ForceRefresh();
			if (m_SsoCustomUserRoles != null) m_SsoCustomUserRoles.ForceRefresh();
			if (m_SsoCustomUserPropertyValues != null) m_SsoCustomUserPropertyValues.ForceRefresh();
			}

		#endregion
				
		#region Overridable member control
		protected override bool MakeNameUnique() { return false;}

		protected internal override void Clear() {
			// base.Clear runs first. m_ID is not reset here, so the identity survives while every
			// other field returns to its initial value.
			base.Clear();
			m_SSOType = Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_Identifier = string.Empty;
			m_AccountDisabled = false;
			m_Validity = null;
			m_SsoCustomUserManualGroups = null;
			m_SsoCustomUserRoles = null;
			m_SsoCustomUserPropertyValues = null;
			}
		
		internal override void RefreshMember(DataRow dr) {
			// ID and SSOType are converted from their string form. Name and Identifier are cast
			// directly, while Description and Validity are checked for DBNull first and become
			// null in that case.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_SSOType = DWConvertion.ToGuid(dr[MEMBER_SSOTYPE].ToString());
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is DBNull)) m_Description = (string)dr[MEMBER_DESCRIPTION];
			else m_Description = null;
			m_Identifier = (string)dr[MEMBER_IDENTIFIER];
			m_AccountDisabled = DWConvertion.ToBoolean(dr[MEMBER_ACCOUNTDISABLED]);
			if (!(dr[MEMBER_VALIDITY] is DBNull)) m_Validity = (string)dr[MEMBER_VALIDITY];
			else m_Validity = null;
			}		

		protected override void UpdateMember(DataTable dt, ref object[] arr) {
			// Forces the lazy load before copying the fields, so the written row reflects loaded
			// values. LoadLazy here only reads IsValid.
			if (!LazyLoaded()) LoadLazyProperties(true);
			// Each value goes to the slot whose index matches the column of the same name in dt.
			// IndexOf returns -1 for a column that is absent, which would make the assignment
			// throw.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_SSOTYPE)] = m_SSOType;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDENTIFIER)] = m_Identifier;
			arr[dt.Columns.IndexOf(MEMBER_ACCOUNTDISABLED)] = m_AccountDisabled;
			arr[dt.Columns.IndexOf(MEMBER_VALIDITY)] = m_Validity;
			}

		protected override void LoadLazy(DataRow dr, bool refresh) {
			bool valid = IsValid; // Make a phantom read and load every requested lazy column.
			}
		
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
			// An invalid object returns true without saving itself or any child collection.
			if (IsValid) {
				// Only a checked-out or new object writes its own row. Otherwise the method goes
				// straight on to the children.
				if (IsCheckedout || IsNew) {
					if (!Update(throwException)) return false;
					}

				// Property values are saved first, then manual groups (only when recursive is
				// true), then roles. Collections never accessed are null and are skipped. The
				// first failure returns false and leaves the later collections unsaved.
				if (m_SsoCustomUserPropertyValues != null) if (!m_SsoCustomUserPropertyValues.UpdateChilds(recursive, throwException)) return false;
				if (recursive && m_SsoCustomUserManualGroups != null) if (!m_SsoCustomUserManualGroups.UpdateChilds(recursive, throwException)) return false;
				if (m_SsoCustomUserRoles != null) if (!m_SsoCustomUserRoles.UpdateChilds(recursive, throwException)) return false;
				}
			return true;
			}

		#endregion
			
		#region Public/COM members


		/// <summary>
		/// read-only ID of the data object
		/// </summary>
		[DispId(50000), Description("read-only ID of the data object")]
		public string ID { get { return m_ID.ToString(); } }
		
		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001), Description("Returns the parent object.")]
		public SsoCustomUsers Parent { get { OnAccess(); return (SsoCustomUsers)m_Parent; } }
		
		/// <summary>
		/// return the SsoCustomUserHistories collection
		/// </summary>
		[DispId(50002), Description("return the SsoCustomUserHistories collection")]
		public SsoCustomUserHistories History {
			// A new history collection is built and initialised on every read; it is not cached
			// like the other collections.
			get {
				try {
					SsoCustomUserHistories hist = new SsoCustomUserHistories(this.Root);
					hist.Init(this);
					return hist;
				} catch (Exception ex) {throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// type of the custom SSO provider
		/// </summary>
		[DispId(140), Description("type of the custom SSO provider")]
		public string SSOType {
			get { OnAccess(); return m_SSOType.ToString();}
			// new Guid throws on a null or non-GUID string before SetChanged runs, so the field
			// and the change flag stay as they were.
			set { if (CanChange(true)) { m_SSOType = new Guid(value);SetChanged(); }}
		}
		
		/// <summary>
		/// Unique Name of the custom user
		/// </summary>
		[DispId(110), Description("Unique Name of the custom user")]
		public string Name {
			get { OnAccess(); return m_Name;}
			// When CanChange(true) returns false, the assignment is dropped and SetChanged is not
			// called.
			set { if (CanChange(true)) { m_Name = value;SetChanged(); }}
		}
		
		/// <summary>
		/// Description of the custom user
		/// </summary>
		[DispId(120), Description("Description of the custom user")]
		public string Description {
			get { OnAccess(); return m_Description;}
			set { if (CanChange(true)) { m_Description = value;SetChanged(); }}
		}
		
		/// <summary>
		/// String identifier delivered by the sso provider
		/// </summary>
		[DispId(130), Description("String identifier delivered by the sso provider")]
		public string Identifier {
			get { OnAccess(); return m_Identifier;}
			set { if (CanChange(true)) { m_Identifier = value;SetChanged(); }}
		}
		
		/// <summary>
		/// If set to true, the account is disabled.
		/// </summary>
		[DispId(150), Description("If set to true, the account is disabled.")]
		public bool AccountDisabled {
			get { OnAccess(); return m_AccountDisabled;}
			set { if (CanChange(true)) { m_AccountDisabled = value;SetChanged(); }}
		}
		
		/// <summary>
		/// Contains Xml structure defining the validity of the object, otherwise null.
		/// </summary>
		[DispId(160), Description("Contains Xml structure defining the validity of the object, otherwise null.")]
		public string Validity {
			get { OnAccess(); return m_Validity;}
			set { if (CanChange(true)) { m_Validity = value;SetChanged(); }}
		}
		
		/// <summary>
		/// Returns the main SsoCustomUserManualGroups collection.
		/// </summary>
		[DispId(113200), Description("Returns the main SsoCustomUserManualGroups collection.")]
		public SsoCustomUserManualGroups SsoCustomUserManualGroups {
			get {
				try {
					// A new, unsaved object with an empty ID gets null here. Otherwise the filter
					// becomes WC_PREFIX plus, for example, IDCustomUser='9C916FD3-A7C7-...'. The
					// ID is upper-cased because Guid.ToString yields lowercase.
					if (this.m_SsoCustomUserManualGroups == null && Identification() != Guid.Empty) {
						m_SsoCustomUserManualGroups = this.Root.Factory.CreateSsoCustomUserManualGroups(this, IsReadOnly);
						this.m_SsoCustomUserManualGroups.Init(DataObjectBase.WC_PREFIX + "IDCustomUser='" + Identification().ToString().ToUpper() + @"'");
					}
					return m_SsoCustomUserManualGroups;
				} catch (Exception ex) {throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// Returns the main SsoCustomUserRoles collection.
		/// </summary>
		[DispId(114300), Description("Returns the main SsoCustomUserRoles collection.")]
		public SsoCustomUserRoles SsoCustomUserRoles {
			get {
				try {
					// Roles and property values filter on the IDCombAuthObj column, not on
					// IDCustomUser as the manual groups do.
					if (this.m_SsoCustomUserRoles == null && Identification() != Guid.Empty) {
						m_SsoCustomUserRoles = this.Root.Factory.CreateSsoCustomUserRoles(this, IsReadOnly);
						this.m_SsoCustomUserRoles.Init(DataObjectBase.WC_PREFIX + "IDCombAuthObj='" + Identification().ToString().ToUpper() + @"'");
					}
					return m_SsoCustomUserRoles;
				} catch (Exception ex) {throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// Returns the main SsoCustomUserPropertyValues collection.
		/// </summary>
		[DispId(114000), Description("Returns the main SsoCustomUserPropertyValues collection.")]
		public SsoCustomUserPropertyValues SsoCustomUserPropertyValues {
			get {
				try {
					if (this.m_SsoCustomUserPropertyValues == null && Identification() != Guid.Empty) {
						m_SsoCustomUserPropertyValues = this.Root.Factory.CreateSsoCustomUserPropertyValues(this, IsReadOnly);
						this.m_SsoCustomUserPropertyValues.Init(DataObjectBase.WC_PREFIX + "IDCombAuthObj='" + Identification().ToString().ToUpper() + @"'");
					}
					return m_SsoCustomUserPropertyValues;
				} catch (Exception ex) {throw new COMTreeException(ex);}
			}
		}
		
		/// <summary>
		/// Get or set the validity object defineing the valid datetime range of the user
		/// </summary>
		[DispId(50010), Description("Get or set the validity object defineing the valid datetime range of the user")]
		public ValidityDate ValidityObject {
			// Every read deserializes m_Validity into a fresh ValidityDate, so editing the
			// returned object has no effect until it is assigned back. The setter stores the
			// serialized form in the same field that Validity exposes.
			get { OnAccess(); ValidityDate vd = new ValidityDate(); vd.Deserialize(m_Validity); return vd; }
			set { if (CanChange(true)) {m_Validity = value.Serialize(); SetChanged();}}
		}
		#endregion
				
	}
}
