/*
 * A project data object with a name, a description and an upgrade version. It owns a Properties
 * collection and two lazily built child collections, Aleas and ProjectRoles. The base class loads
 * and saves the project through RefreshMember and UpdateMember, which map the four MEMBER_ columns
 * to the private fields. Each child collection is created on its first read with a filter on this
 * project's upper-cased ID; once it exists, RefreshCollections forces it to reload and
 * UpdateWithChildCollections saves it after the project itself. The permission and role queries
 * get matching IDs from the server, build a where-clause from them and initialise a read-only
 * collection with it, using 0=1 when nothing matched.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using System.Text;
using AlnoLix.ServerAPI.Connect;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace  AlnoLix_ComTree60
{
	/// Object <c>Project</c>
	[System.Runtime.InteropServices.Guid("4c732f8e-07d5-4f40-b88b-2656f29d5cd2")]
	[Description("A single project containg several different client models")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class Project : DataObjectBase
	{
		internal const string OBJECT_TYPE = "Project";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_UPGRADEVERSION = "UpgradeVersion";

		/// <summary>
		/// m_Properties, m_Aleas and m_ProjectRoles stay null until their getters first run.
		/// Refresh and update code checks for null and skips any collection that was never opened.
		/// </summary>
		private Properties m_Properties;
		private System.Guid m_ID;
		/// <summary>
		/// The name starts as the empty string rather than null, and Clear resets it the same way.
		/// </summary>
		private string m_Name = String.Empty;
		private string m_Description;
		private int m_UpgradeVersion;
		private Aleas m_Aleas;
		private ProjectRoles m_ProjectRoles;

		/// Project
		/// <param name="Parent"> The parent collection object</param>
		/// <param name="ReadOnly"> Defines <c>True</c> if server object is to open read-only</param>
		protected internal Project(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		#region class methods

		/// Identification
		[ComVisible(false)]
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// Identification
		/// <param name="ID"> New object key</param>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// IdentificationColumn
		internal override string IdentificationColumn()
		{
			return (MEMBER_ID);
		}

		/// IsSsoMember - Identifies wether this kernel Object is a SingleSignon authentication object
		internal override bool IsSsoMember()
		{
			return (OBJECTGROUP_SSO);
		}

		/// MultipleParentType
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// IdentificationName
		[ComVisible(false)]
		public override string IdentificationName()
		{
			OnAccess();
			return (m_Name);
		}

		/// ObjectType
		[ComVisible(false)]
		public override string ObjectType()
		{
			return (Project.OBJECT_TYPE);
		}

		/// ObjectName
		[ComVisible(false)]
		public static string ObjectName()
		{
			return (Project.OBJECT_TYPE);
		}

		/// UpdateProperties
		protected override void UpdateProperties()
		{
			// Properties are saved only if the Properties getter created the collection earlier.
			if (m_Properties != null)
			{
				m_Properties.Update();
			}
		}

		/// RefreshCollections
		protected override void RefreshCollections()
		{
			// Start Refresh of all available child collections
			if (this.ID == Guid.Empty.ToString())
				return;
			// This point is reached only for a non-empty ID. Only child collections that already
			// exist are forced to reload; unopened ones stay unloaded.
			if (m_Aleas != null)
			{
				m_Aleas.ForceRefresh();
			}
			if (m_ProjectRoles != null)
			{
				m_ProjectRoles.ForceRefresh();
			}
		}

		/// MakeNameUnique
		protected override bool MakeNameUnique()
		{
			return true;
		}

		/// Clear
		protected internal override void Clear()
		{
			// The child references are dropped so that the getters rebuild them, with fresh
			// filters, on the next access. m_Properties is not reset here.
			base.Clear();
			m_Name = String.Empty;
			m_Description = null;
			m_UpgradeVersion = 0;
			m_Aleas = null;
			m_ProjectRoles = null;
		}

		/// RefreshMember
		/// <param name="dr">The data row containing the data</param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// Name is cast directly, so the Name column must hold a string. Description may be
			// DBNull and then becomes null.
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			// Convert.ToInt32 accepts any numeric column type but throws on DBNull.
			m_UpgradeVersion = Convert.ToInt32(dr[MEMBER_UPGRADEVERSION]);
		}

		/// UpdateMember
		/// <param name="dt"> resulttable</param>
		/// <param name="arr"> resultrow</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			if (!LazyLoaded())
			{
				LoadLazyProperties(true);
			}
			// Each column must exist in dt, since IndexOf returns -1 for a missing name and
			// arr[-1] throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_UPGRADEVERSION)] = m_UpgradeVersion;
		}

		#endregion

		/// LoadLazy
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			bool b = this.IsValid;
		}

		#region Update with child collections

		/// UpdateWithChildCollections
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid project returns true without saving anything. For a valid one, the
			// project is saved first (only if checked out or new), then ProjectRoles if opened,
			// then Aleas only when recursive. The first failure stops the sequence and returns
			// false.
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					if (!this.Update(throwException))
					{
						return false;
					}
				}
				if (m_ProjectRoles != null)
				{
					if (!m_ProjectRoles.UpdateChilds(recursive, throwException))
					{
						return false;
					}
				}
				if (recursive)
				{
					if (m_Aleas != null)
					{
						if (!m_Aleas.UpdateChilds(recursive, throwException))
						{
							return false;
						}
					}
				}
			}
			return true;
		}

		#endregion

		#region Public members and properties

        [DispId(50000)]
        [Description("read-only ID of the data object")]
        public string ID
        {
            get { return m_ID.ToString(); }
        }

		/// Parent
		[Description("Returns the parent object.")]
		[DispId(50001)]
		public Projects Parent
		{
			get
			{
				OnAccess();
				return (Projects)m_Parent;
			}
		}

		[DispId(50002)]
		[Description("return the ProjectHistories collection")]
		public ProjectHistories History
		{
			get
			{
				try
				{
					// A fresh history collection is built on every read.
					ProjectHistories coll = new ProjectHistories(Root);
					coll.Init(this);
					return (coll);
				}
				catch (System.Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		[DispId(50003)]
		[Description("return the Properties collection")]
		public Properties Properties
		{
			get
			{
				try
				{
					// Unlike History, the Properties collection is created once and cached for
					// later reads and for UpdateProperties.
					if (m_Properties == null)
					{
						m_Properties = new Properties(Root);
						m_Properties.Init(this);
					}
					return (m_Properties);
				}
				catch (System.Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		[DispId(100)]
		[Description("unique name of the project within the object store")]
		public string Name
		{
			get
			{
				OnAccess();
				return (m_Name);
			}
			set
			{
				if (CanChange(true) == true)
				{
					m_Name = value;
					SetChanged();
				}
			}
		}

		[DispId(110)]
		[Description("Description of the project")]
		public string Description
		{
			get
			{
				OnAccess();
				return (m_Description);
			}
			set
			{
				if (CanChange(true) == true)
				{
					m_Description = value;
					SetChanged();
				}
			}
		}

		[DispId(130)]
		[Description("Version of the reporting in case of upgrading")]
		public int UpgradeVersion
		{
			get
			{
				OnAccess();
				return (m_UpgradeVersion);
			}
			set
			{
				if (CanChange(true) == true)
				{
					m_UpgradeVersion = value;
					SetChanged();
				}
			}
		}

		[DispId(120)]
		[Description("Returns the main Aleas collection.")]
		public Aleas Aleas
		{
			get
			{
				try
				{
					// The collection is built only when the ID is non-empty, so a project with an
					// empty ID returns null. The filter is WC_PREFIX followed by IDProject='<ID in
					// upper case>'.
					if ((this.m_Aleas == null) && (this.Identification() != System.Guid.Empty))
					{
						this.m_Aleas = Root.Factory.CreateAleas(this, IsReadOnly);
						m_Aleas.Init(DataObjectBase.WC_PREFIX + "IDProject" + "='" + this.Identification().ToString().ToUpper() + "'");
					}
					return (this.m_Aleas);
				}
				catch (Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		[DispId(108600)]
		[Description("Returns the main ProjectRoles collection.")]
		public ProjectRoles ProjectRoles
		{
			get
			{
				try
				{
					if ((this.m_ProjectRoles == null) && (this.Identification() != System.Guid.Empty))
					{
						this.m_ProjectRoles = Root.Factory.CreateProjectRoles(this, IsReadOnly);
						// Roles are filtered on the IDProjectOrModel column rather than IDProject.
						m_ProjectRoles.Init(DataObjectBase.WC_PREFIX + "IDProjectOrModel" + "='" + this.Identification().ToString().ToUpper() + "'");
					}
					return (this.m_ProjectRoles);
				}
				catch (Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		/// GetInheritedPermission
		[Description("The method returns true if the current user inherits the defined permission. The current state of the permission will be inherited from all relevant authorization objects the user is assigned to depending on the sso ticket. ")]
		[DispId(50100)]
		public bool GetInheritedPermission(FendeZo.Permission Source)
		{
			try
			{
				// A null permission returns false without a server call. Both IDs are sent in
				// upper case.
				if (Source == null) return (false);
				return (this.Root.Data.HasModelPermission(this.Identification().ToString().ToUpper(), Source.Identification().ToString().ToUpper()));
			}
			catch (Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

		/// GetEffectivePermissions
		[Description("The method retrieves the effective permissisons for a specific user or group on this object. If WhatIf is set to true, the checked out records of the current connected user is taken into account.")]
		[DispId(50101)]
		public FendeZo.Permissions GetEffectivePermissions(AuthorizationObject UserOrGroup, bool WhatIf)
		{
			// A null user or group returns null rather than an empty collection.
			if (UserOrGroup == null)
			{
				return (null);
			}
			string filter = string.Empty;
			FendeZo.Permissions permissions = this.Root.Factory.CreatePermissions(this, true);
			// The server is queried with the project ID, the ID of the ProjectPermission type, the
			// user or group ID and WhatIf. If this call throws, nothing has been assigned to dt
			// for disposal.
			DataTable dt = this.Root.Data.GetModelPermissions(this.Identification().ToString().ToUpper(),
			                                       this.Root.TypeInfo.PermissionTypes.GetPermissionType(EPermissionType.ProjectPermission).ID.ToString().ToUpper(),
			                                       UserOrGroup.Identification().ToString().ToUpper(), WhatIf);
			try
			{
				StringBuilder sb = new StringBuilder();
				
				foreach (DataRow dr in dt.Rows)
				{
					// Each row adds one ID condition, joined with " or ". For example, rows A and
					// B give WC_PREFIX ID='A' or WC_PREFIX ID='B'.
					string s = DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + dr[MEMBER_ID].ToString().ToUpper() + "'";
					if (sb.Length > 0)
						sb.Append(" or ");
					sb.Append(s);
				}
				filter = sb.ToString();
			}
			finally
			{
				// The table is disposed even if building the filter throws.
				if (dt != null)
				{
					dt.Dispose();
				}
			}
			if (filter.Length <= 0)
			{
					// 0=1 is never true, so when no rows came back Init receives a filter that
					// selects nothing instead of an empty string.
					filter= "0=1";
			}
			permissions.Init(filter);
			return (permissions);
		}

		/// GetEffectiveRoles
		[DispId(50102)]
		[Description("The method retrieves the effective roles for a specific user or group on this object.")]
		public FendeZo.ProjectRoles GetEffectiveRoles(AuthorizationObject UserOrGroup)
		{
			if (UserOrGroup == null)
			{
				return (null);
			}
			string filter = string.Empty;
			// The roles collection is read-only and has this project as its parent.
			ProjectRoles roles = this.Root.Factory.CreateProjectRoles(this, true);
			DataTable dt = this.Root.Data.GetModelRoles(this.Identification().ToString().ToUpper(), UserOrGroup.Identification().ToString().ToUpper());
			try
			{
				StringBuilder strb = new StringBuilder();
				foreach (DataRow row in dt.Rows)
				{
					// Each ID is parsed as a Guid before it is quoted in upper case, so a value
					// that is not a Guid throws FormatException here.
					Guid id = new Guid(row[MEMBER_ID].ToString());
					string t = "'" + id.ToString().ToUpper() + "'";
					if (strb.Length > 0)
					{
						strb.Append(",");
					}
					strb.Append(t);
				}
				filter = strb.ToString();
				if (filter.Length > 0)
				{
					// The prefix is added once around an IN list. For example, IDs A and B give
					// WC_PREFIX ID in ('A','B').
					filter = DataObjectBase.WC_PREFIX + MEMBER_ID + " in (" + filter + ")";
				}
			}
			finally
			{
				if (dt != null)
				{
					dt.Dispose();
				}
			}
			if (filter.Length <= 0)
			{
				// As in GetEffectivePermissions, an empty result becomes the never-true filter
				// 0=1.
				filter = "0=1";
			}
			roles.Init(filter);
			return (roles);
		}

		#endregion
	}
}
