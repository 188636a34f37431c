// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>Reporting</c> represents a Reporting.
	/// </summary>
	public partial class Reporting : DataObjectBase
	{
		/// <summary>
		/// ObjectName returns CLASSNAME and ObjectType returns OBJECT_TYPE; both now hold the same
		/// text.
		/// </summary>
		internal const string CLASSNAME = "Reporting";
		internal const string OBJECT_TYPE = "Reporting";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These nine column names feed DataMembers and the column lookups in UpdateMember.
		/// RefreshMember repeats them as literals, so a rename has to change both.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_SETTINGXML = "SettingXML";
		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";
		internal const string MEMBER_TYPE = "Type";
		internal const string MEMBER_UPGRADEVERSION = "UpgradeVersion";
		internal const string MEMBER_TYPEID = "TypeID";

		private Guid m_ID;
		private Guid m_IDProject;
		/// <summary>
		/// m_Name starts as an empty string. Clear, and RefreshMember on a DBNull name, set it to
		/// null, so callers can still receive null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_SettingXML;
		private Guid m_IDXMLDefinition;
		private Guid m_Type;
		private int m_UpgradeVersion;
		private Guid m_TypeID;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_SettingXML
		{
			get { return MEMBER_SETTINGXML; }
		}

		public static string Property_IDXMLDefinition
		{
			get { return MEMBER_IDXMLDEFINITION; }
		}

		public static string Property_Type
		{
			get { return MEMBER_TYPE; }
		}

		public static string Property_UpgradeVersion
		{
			get { return MEMBER_UPGRADEVERSION; }
		}

		public static string Property_TypeID
		{
			get { return MEMBER_TYPEID; }
		}

		/// <summary>
		/// A new collection is returned on each call, listing the nine columns in declaration
		/// order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECT, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_SETTINGXML, MEMBER_IDXMLDEFINITION, MEMBER_TYPE, MEMBER_UPGRADEVERSION, MEMBER_TYPEID};
		}

		protected internal Reporting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// OnAccess runs first, then the name is returned, which may be null as described at
		/// m_Name.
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
		/// base.Clear runs first, then every field except m_ID returns to its default, so the
		/// object keeps its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProject = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_SettingXML = default(string);
			m_IDXMLDefinition = default(Guid);
			m_Type = default(Guid);
			m_UpgradeVersion = default(int);
			m_TypeID = default(Guid);
		}

		/// <summary>
		/// DBNull in a string column becomes null, and DBNull in UpgradeVersion becomes 0. Any
		/// other UpgradeVersion value goes through Convert.ToInt32, which throws on text that isn't
		/// a number.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_SettingXML = dr["SettingXML"] is DBNull ? null : dr["SettingXML"].ToString();
			this.m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			this.m_Type = DWConvertion.ToGuid(dr["Type"]);
			this.m_UpgradeVersion = dr["UpgradeVersion"] is DBNull ? 0 : Convert.ToInt32(dr["UpgradeVersion"]);
			this.m_TypeID = DWConvertion.ToGuid(dr["TypeID"]);
		}

		/// <summary>
		/// Null strings are written as plain null, not DBNull. The table must hold all nine
		/// columns, since a missing one gives IndexOf -1 and the write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_SETTINGXML)] = m_SettingXML;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
			arr[dt.Columns.IndexOf(MEMBER_TYPE)] = m_Type;
			arr[dt.Columns.IndexOf(MEMBER_UPGRADEVERSION)] = m_UpgradeVersion;
			arr[dt.Columns.IndexOf(MEMBER_TYPEID)] = m_TypeID;
		}

		/// <summary>
		/// Only this object is saved. The child collections exposed below are not walked here, so
		/// their changes need their own update.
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

		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// The cast throws InvalidCastException if the stored parent is some other collection type.
		/// </summary>
		public Reportings Parent
		{
			get
			{
				OnAccess();
				return (Reportings)(m_Parent);
			}
		}

		/// <summary>
		/// The factory is called on every read, so two reads can give two separate collection
		/// objects.
		/// </summary>
		public ReportingHistories History
		{
			get
			{
				return this.Root().Factory.CreateReportingHistories(this.Root(), this);
			}
		}

		public Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProject = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Guid.Empty gives null. A cached Project is returned as is; otherwise a parentless
		/// Projects collection is filtered on the upper-cased ID and indexed by the Guid.
		/// </summary>
		public Project Project
		{
			get
			{
				if (m_IDProject != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProject);
					if (ic is Project)
					{
						return (Project)ic;
					}
					Projects parent = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProject.ToString().ToUpper() + @"'");
					return parent[m_IDProject];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Null clears the link to Guid.Empty. A Project from a different Root throws
					// before m_IDProject is written.
					if (value == null)
					{
						this.m_IDProject = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProject = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			// The value is stored as given; this setter does no checks of its own, such as length
			// or uniqueness.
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
		/// The XML is kept as plain text and is not parsed or checked here.
		/// </summary>
		public string SettingXML
		{
			get
			{
				OnAccess();
				return m_SettingXML;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SettingXML = value;
					SetChanged();
				}
			}
		}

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

		public Guid Type
		{
			get
			{
				OnAccess();
				return m_Type;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Type = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// RefreshMember maps a DBNull UpgradeVersion to 0, so 0 read back may also mean no stored
		/// value.
		/// </summary>
		public int UpgradeVersion
		{
			get
			{
				OnAccess();
				return m_UpgradeVersion;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UpgradeVersion = value;
					SetChanged();
				}
			}
		}

		public Guid TypeID
		{
			get
			{
				OnAccess();
				return m_TypeID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_TypeID = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Gives null while the ID is Guid.Empty. Otherwise a fresh collection with this object as
		/// parent is filtered on IDReporting='&lt;upper-cased ID&gt;'; the second Init argument is
		/// !IsNew, so a new Reporting passes false.
		/// </summary>
		public ReportingAliass ReportingAliass
		{
			get
			{
				ReportingAliass collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingAliass(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingBookFolders ReportingBookFolders
		{
			get
			{
				ReportingBookFolders collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookFolders(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingFolders ReportingFolders
		{
			get
			{
				ReportingFolders collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingFolders(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingJoinedUsers ReportingJoinedUsers
		{
			get
			{
				ReportingJoinedUsers collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingJoinedUsers(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingPOVAreaBackgrounds ReportingPOVAreaBackgrounds
		{
			get
			{
				ReportingPOVAreaBackgrounds collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingPOVAreaBackgrounds(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingPOVLayouts ReportingPOVLayouts
		{
			get
			{
				ReportingPOVLayouts collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingPOVLayouts(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Unlike the other child collections, roles are filtered on the IDProjectOrModel column,
		/// not IDReporting.
		/// </summary>
		public ReportingRoles ReportingRoles
		{
			get
			{
				ReportingRoles collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingRoles(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProjectOrModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingSchedules ReportingSchedules
		{
			get
			{
				ReportingSchedules collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingSchedules(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingScripts ReportingScripts
		{
			get
			{
				ReportingScripts collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingScripts(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Follows the same pattern: null for an empty ID, and otherwise a new filtered collection
		/// on every read.
		/// </summary>
		public ReportingUserSettings ReportingUserSettings
		{
			get
			{
				ReportingUserSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingUserSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReporting='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
