// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>Setting</c> represents a Setting.
	/// </summary>
	public partial class Setting : DataObjectBase
	{
		/// <summary>
		/// ObjectType returns OBJECT_TYPE and ObjectName returns CLASSNAME. IsSsoMember reports
		/// OBJECTGROUP_SSO, which is false.
		/// </summary>
		internal const string CLASSNAME = "Setting";
		internal const string OBJECT_TYPE = "Setting";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Each constant is a column name. DataMembers and UpdateMember use the constants, while
		/// RefreshMember uses the same text as literals, so both must change together.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPARENTSETTING = "IDParentSetting";
		internal const string MEMBER_IDSETTINGTYPE = "IDSettingType";
		internal const string MEMBER_IDSETTINGDATATYPE = "IDSettingDataType";
		internal const string MEMBER_IDSETTINGAUTHENTICATIONLEVEL = "IDSettingAuthenticationLevel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_DEFAULTVALUE = "DefaultValue";
		internal const string MEMBER_FROMVERSION = "FromVersion";
		internal const string MEMBER_TOVERSION = "ToVersion";
		internal const string MEMBER_XMLDEFINITION = "XMLDefinition";
		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";

		private Guid m_ID;
		private Guid m_IDParentSetting;
		private Guid m_IDSettingType;
		private Guid m_IDSettingDataType;
		private Guid m_IDSettingAuthenticationLevel;
		/// <summary>
		/// Starts as "" on a fresh object. Clear, and RefreshMember reading a DBNull Name, set it
		/// to null, so Name and IdentificationName can return null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_DefaultValue;
		private string m_FromVersion;
		private string m_ToVersion;
		private string m_XMLDefinition;
		private Guid m_IDXMLDefinition;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDParentSetting
		{
			get { return MEMBER_IDPARENTSETTING; }
		}

		public static string Property_IDSettingType
		{
			get { return MEMBER_IDSETTINGTYPE; }
		}

		public static string Property_IDSettingDataType
		{
			get { return MEMBER_IDSETTINGDATATYPE; }
		}

		public static string Property_IDSettingAuthenticationLevel
		{
			get { return MEMBER_IDSETTINGAUTHENTICATIONLEVEL; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_DefaultValue
		{
			get { return MEMBER_DEFAULTVALUE; }
		}

		public static string Property_FromVersion
		{
			get { return MEMBER_FROMVERSION; }
		}

		public static string Property_ToVersion
		{
			get { return MEMBER_TOVERSION; }
		}

		public static string Property_XMLDefinition
		{
			get { return MEMBER_XMLDEFINITION; }
		}

		public static string Property_IDXMLDefinition
		{
			get { return MEMBER_IDXMLDEFINITION; }
		}

		/// <summary>
		/// Lists the twelve columns in the order of the constants, building a new collection on
		/// each call.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPARENTSETTING, MEMBER_IDSETTINGTYPE, MEMBER_IDSETTINGDATATYPE, MEMBER_IDSETTINGAUTHENTICATIONLEVEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_DEFAULTVALUE, MEMBER_FROMVERSION, MEMBER_TOVERSION, MEMBER_XMLDEFINITION, MEMBER_IDXMLDEFINITION};
		}

		protected internal Setting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// The display name is Name, read after OnAccess. It can be null, as noted on m_Name.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// base.Clear runs first. Then every field except m_ID goes back to its default: Guid.Empty
		/// for keys and null for strings. Name is included, so it no longer equals its initial "".
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDParentSetting = default(Guid);
			m_IDSettingType = default(Guid);
			m_IDSettingDataType = default(Guid);
			m_IDSettingAuthenticationLevel = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_DefaultValue = default(string);
			m_FromVersion = default(string);
			m_ToVersion = default(string);
			m_XMLDefinition = default(string);
			m_IDXMLDefinition = default(Guid);
		}

		/// <summary>
		/// The six Guid columns go through DWConvertion.ToGuid. The six string columns turn DBNull
		/// into null and anything else into its ToString text. All twelve columns must exist in the
		/// row, or the DataRow indexer throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDParentSetting = DWConvertion.ToGuid(dr["IDParentSetting"]);
			this.m_IDSettingType = DWConvertion.ToGuid(dr["IDSettingType"]);
			this.m_IDSettingDataType = DWConvertion.ToGuid(dr["IDSettingDataType"]);
			this.m_IDSettingAuthenticationLevel = DWConvertion.ToGuid(dr["IDSettingAuthenticationLevel"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_DefaultValue = dr["DefaultValue"] is DBNull ? null : dr["DefaultValue"].ToString();
			this.m_FromVersion = dr["FromVersion"] is DBNull ? null : dr["FromVersion"].ToString();
			this.m_ToVersion = dr["ToVersion"] is DBNull ? null : dr["ToVersion"].ToString();
			this.m_XMLDefinition = dr["XMLDefinition"] is DBNull ? null : dr["XMLDefinition"].ToString();
			this.m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
		}

		/// <summary>
		/// Fills arr by each column's position in dt, so the column order in dt does not matter but
		/// all twelve must be present. IndexOf returns -1 for a missing column and the write then
		/// throws. A null string field is placed into arr as null.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPARENTSETTING)] = m_IDParentSetting;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTINGTYPE)] = m_IDSettingType;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTINGDATATYPE)] = m_IDSettingDataType;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTINGAUTHENTICATIONLEVEL)] = m_IDSettingAuthenticationLevel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_DEFAULTVALUE)] = m_DefaultValue;
			arr[dt.Columns.IndexOf(MEMBER_FROMVERSION)] = m_FromVersion;
			arr[dt.Columns.IndexOf(MEMBER_TOVERSION)] = m_ToVersion;
			arr[dt.Columns.IndexOf(MEMBER_XMLDEFINITION)] = m_XMLDefinition;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
		}

		/// <summary>
		/// Saves this Setting only when it is valid and either checked out or new. It returns false
		/// only when Update fails, and true otherwise, even if nothing was written.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Returns the field without calling OnAccess, unlike the other getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Calls OnAccess, then casts the stored parent to Settings.
		/// </summary>
		public Settings Parent
		{
			get
			{
				OnAccess();
				return (Settings)(m_Parent);
			}
		}

		/// <summary>
		/// Raw key with no object-valued companion property in this class. Unlike the object
		/// setters below, it performs no Root check.
		/// </summary>
		public Guid IDParentSetting
		{
			get
			{
				OnAccess();
				return m_IDParentSetting;
			}
			set
			{
				// OnAccess runs before the change only when the root's AllowSetterToRefreshMember
				// flag is set. With the flag off, the setter goes straight to CanChange.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// CanChange(true) gates the write. When it returns false, neither the field nor
				// the changed state is touched.
				if ((CanChange(true)))
				{
					this.m_IDParentSetting = value;
					SetChanged();
				}
			}
		}

		public Guid IDSettingType
		{
			get
			{
				OnAccess();
				return m_IDSettingType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDSettingType = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Guid.Empty gives null. A cached object under the key is returned only if it is a
		/// SettingType; any other cached type falls through to the query. The query is a
		/// SettingTypes collection with no parent, initialised with a filter on the upper-cased ID
		/// and indexed by the key.
		/// </summary>
		public SettingType SettingType
		{
			get
			{
				if (m_IDSettingType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDSettingType);
					if (ic is SettingType)
					{
						return (SettingType)ic;
					}
					SettingTypes parent = this.Root().Factory.CreateSettingTypes(null, this.IsReadOnly);
					// Example: key 0a1b2c3d-0000-0000-0000-000000000001 yields WC_PREFIX +
					// "ID='0A1B2C3D-0000-0000-0000-000000000001'".
					parent.Init(WC_PREFIX + @"ID='" + m_IDSettingType.ToString().ToUpper() + @"'");
					return parent[m_IDSettingType];
				}
				return null;
			}
			// Goes through the same AllowSetterToRefreshMember and CanChange steps as the raw key
			// setter before touching the key.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						// Storing Guid.Empty makes the getter return null later without any cache
						// or query lookup.
						this.m_IDSettingType = System.Guid.Empty;
					}
					else
					{
						// An object from another Root is refused with
						// InconsistentMemberPropertyException, which carries both roots' CosID
						// values. The key stays unchanged in that case.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDSettingType = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Raw key for the data type. Writing it skips the Root check that the SettingDataType
		/// setter performs.
		/// </summary>
		public Guid IDSettingDataType
		{
			get
			{
				OnAccess();
				return m_IDSettingDataType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDSettingDataType = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolved like SettingType, but against SettingDataTypes. The lookup collection takes
		/// this object's IsReadOnly flag.
		/// </summary>
		public SettingDataType SettingDataType
		{
			get
			{
				if (m_IDSettingDataType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDSettingDataType);
					if (ic is SettingDataType)
					{
						return (SettingDataType)ic;
					}
					SettingDataTypes parent = this.Root().Factory.CreateSettingDataTypes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDSettingDataType.ToString().ToUpper() + @"'");
					return parent[m_IDSettingDataType];
				}
				return null;
			}
			// null clears IDSettingDataType. A value from the same Root stores its
			// Identification().
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDSettingDataType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDSettingDataType = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Raw key for the authentication level, guarded only by CanChange.
		/// </summary>
		public Guid IDSettingAuthenticationLevel
		{
			get
			{
				OnAccess();
				return m_IDSettingAuthenticationLevel;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDSettingAuthenticationLevel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolved like SettingType: an empty key gives null, a cached SettingAuthenticationLevel
		/// wins, and otherwise a SettingAuthenticationLevels query runs on the upper-cased ID.
		/// </summary>
		public SettingAuthenticationLevel SettingAuthenticationLevel
		{
			get
			{
				if (m_IDSettingAuthenticationLevel != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDSettingAuthenticationLevel);
					if (ic is SettingAuthenticationLevel)
					{
						return (SettingAuthenticationLevel)ic;
					}
					SettingAuthenticationLevels parent = this.Root().Factory.CreateSettingAuthenticationLevels(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDSettingAuthenticationLevel.ToString().ToUpper() + @"'");
					return parent[m_IDSettingAuthenticationLevel];
				}
				return null;
			}
			// SetChanged is called in both the null and the non-null case, but not when the Root
			// check throws.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDSettingAuthenticationLevel = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDSettingAuthenticationLevel = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The setter stores the value as given, null included, with no trimming or uniqueness
		/// check here. The new value is what IdentificationName returns.
		/// </summary>
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Description = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The default is kept as plain text. This class does no parsing against IDSettingDataType.
		/// </summary>
		public string DefaultValue
		{
			get
			{
				OnAccess();
				return m_DefaultValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DefaultValue = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// FromVersion and ToVersion are free strings, and this class never compares or orders
		/// them.
		/// </summary>
		public string FromVersion
		{
			get
			{
				OnAccess();
				return m_FromVersion;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_FromVersion = value;
					SetChanged();
				}
			}
		}

		public string ToVersion
		{
			get
			{
				OnAccess();
				return m_ToVersion;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ToVersion = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// XMLDefinition and IDXMLDefinition are separate fields, so setting one does not change
		/// the other.
		/// </summary>
		public string XMLDefinition
		{
			get
			{
				OnAccess();
				return m_XMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLDefinition = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Raw Guid only. No property in this class resolves it to an object.
		/// </summary>
		public Guid IDXMLDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLDefinition = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Each of the 21 collection properties from here down follows one pattern. It returns null
		/// while this Setting's ID is Guid.Empty. Otherwise every read calls the factory again and
		/// passes Init a filter on IDSetting equal to the upper-cased ID.
		/// </summary>
		public AleaUserSettings AleaUserSettings
		{
			get
			{
				AleaUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateAleaUserSettings(this, this.IsReadOnly);
					// Init gets !IsNew as its second argument, so a Setting not yet saved passes
					// false.
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Store the result if you need it more than once, since each read repeats the factory call
		/// and Init.
		/// </summary>
		public ApplicationBookingStoreRoleSettings ApplicationBookingStoreRoleSettings
		{
			get
			{
				ApplicationBookingStoreRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// The factory gets this Setting as owner, while the key lookups above pass
					// null as parent.
					collection = this.Root().Factory.CreateApplicationBookingStoreRoleSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingStoreUserSettings ApplicationBookingStoreUserSettings
		{
			get
			{
				ApplicationBookingStoreUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingStoreUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationPlanningRoleSettings ApplicationPlanningRoleSettings
		{
			get
			{
				ApplicationPlanningRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationPlanningRoleSettings(this, this.IsReadOnly);
					// The factory also gets this object's IsReadOnly flag.
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationPlanningUserSettings ApplicationPlanningUserSettings
		{
			get
			{
				ApplicationPlanningUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationPlanningUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public AuthorizationSettingValues AuthorizationSettingValues
		{
			get
			{
				AuthorizationSettingValues collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateAuthorizationSettingValues(this, this.IsReadOnly);
					// Example: ID 0a1b2c3d-0000-0000-0000-000000000001 gives the filter WC_PREFIX
					// + "IDSetting='0A1B2C3D-0000-0000-0000-000000000001'".
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelRoleSettings ModelRoleSettings
		{
			get
			{
				ModelRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelRoleSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelUserSettings ModelUserSettings
		{
			get
			{
				ModelUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// This uses the same IDSetting column as the other collections, so only the
					// collection type differs.
					collection = this.Root().Factory.CreateModelUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectRoleSettings ProjectRoleSettings
		{
			get
			{
				ProjectRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectRoleSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectUserSettings ProjectUserSettings
		{
			get
			{
				ProjectUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingBookFolderUserSettings ReportingBookFolderUserSettings
		{
			get
			{
				ReportingBookFolderUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// Returns null, not an empty collection, for a Setting whose ID has not been
					// set, so callers must check before enumerating.
					collection = this.Root().Factory.CreateReportingBookFolderUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingBookUserSettings ReportingBookUserSettings
		{
			get
			{
				ReportingBookUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingFolderRoleSettings ReportingFolderRoleSettings
		{
			get
			{
				ReportingFolderRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingFolderRoleSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingFolderUserSettings ReportingFolderUserSettings
		{
			get
			{
				ReportingFolderUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// Same filter and ownership as the collections above.
					collection = this.Root().Factory.CreateReportingFolderUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingReportRoleSettings ReportingReportRoleSettings
		{
			get
			{
				ReportingReportRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportRoleSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingReportUserSettings ReportingReportUserSettings
		{
			get
			{
				ReportingReportUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingRoleSettings ReportingRoleSettings
		{
			get
			{
				ReportingRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// Each read goes through the factory, so two reads may not return the same
					// instance.
					collection = this.Root().Factory.CreateReportingRoleSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingUserSettings ReportingUserSettings
		{
			get
			{
				ReportingUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public SettingValues SettingValues
		{
			get
			{
				SettingValues collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// SettingValues uses the same IDSetting filter, with this Setting as owner.
					collection = this.Root().Factory.CreateSettingValues(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public VisualFrameworkRoleSettings VisualFrameworkRoleSettings
		{
			get
			{
				VisualFrameworkRoleSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateVisualFrameworkRoleSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public VisualFrameworkUserSettings VisualFrameworkUserSettings
		{
			get
			{
				VisualFrameworkUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// Last of the 21: null when the ID is Guid.Empty, otherwise filtered on the
					// upper-cased ID.
					collection = this.Root().Factory.CreateVisualFrameworkUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDSetting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
