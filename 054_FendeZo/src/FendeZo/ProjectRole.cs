/*
 * Provides the COM-visible objects for project or model roles: a role collection, a
 * role-permission collection, a read-only history record for a role's authorization-object link,
 * and the role object itself. Each collection fills members from data rows through CreateMember,
 * creates new members through Add, and finds members by Guid or by position, and the role
 * collection also finds them by case-insensitive name. Public lookups wrap any failure in
 * COMTreeException. A ProjectRole reads its columns in RefreshMember, writes them back in
 * UpdateMember, and creates its permission and authorization-object collections lazily, filtered
 * by its own ID. UpdateWithChildCollections saves the role before those child collections.
 */
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.InteropServices;

namespace FendeZo
{
	/// <summary>
	/// The collection object for data type ProjectRole
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("The collection object for data type ProjectRole")]
	[Guid("d0f4ab4b-411a-4c2b-850a-c9c44e94f236")]
	[ComVisible(true)]
	public class ProjectRoles : DataCollectionBase
	{
		protected internal ProjectRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}
		/// <summary>
		/// Runs CheckTimeStamp and OnAccess before wrapping the values enumerator of m_Collection,
		/// so every strongly typed walk in this class starts with the same access checks.
		/// </summary>
		internal ProjectRolesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectRolesEnumerator(m_Collection.Values.GetEnumerator());
		}
		/// <summary>
		/// Returns a ProjectRole object by key. the function returns an exception if the key does not exist.
		/// </summary>
		/// <returns>ProjectRole object or exception</returns>
		[DispId(50000)]
		[Description("Returns a ProjectRole object by key. the function returns an exception if the key does not exist.")]
		public ProjectRole ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The Guid constructor throws FormatException on a malformed key. The catch below
				// turns that into a COMTreeException, the same as a missing member.
				object obj = m_Collection[new System.Guid(key)];
				if (obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ProjectRole)obj;
			}
			catch (Exception e)
			{
				// Every failure, including the not-found exception thrown just above, reaches COM
				// callers as a COMTreeException.
				throw new COMTreeException(e);
			}
		}
		/// <summary>
		/// Internal overload for callers that already hold a Guid, so no string parsing is needed.
		/// The checks and error wrapping are the same as the string version.
		/// </summary>
		internal ProjectRole ItemByGuid(System.Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_Collection[key];
				if (obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ProjectRole)obj;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		/// <summary>
		/// Returns a ProjectRole object by numeric index. The function returns null if no ProjectRole object with the given index was found.
		/// </summary>
		/// <returns>ProjectRole object or null</returns>
		[DispId(50001)]
		[Description("Returns a ProjectRole object by numeric index. The function returns null if no ProjectRole object with the given index was found.")]
		public ProjectRole Item(System.Int32 Index)
		{
			try
			{
				// The counter starts at -1, so the first member has index 0. For example, Index 2
				// returns the third member the values enumerator yields. A negative index, or one
				// at or beyond the count, walks the whole collection and returns null.
				int currentCounter = -1;
				ProjectRole result = null;
				ProjectRolesEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					currentCounter++;
					result = enumerator.Current;
					if (currentCounter == Index)
					{
						return result;
					}
				}
				return null;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		/// <summary>
		/// Returns a ProjectRole by name. Returns an exception if no ProjectRole object with name memberName was found.
		/// </summary>
		/// <returns>ProjectRole object or exception</returns>
		[DispId(50002)]
		[Description("Returns a ProjectRole by name. Returns an exception if no ProjectRole object with name memberName was found.")]
		public ProjectRole ItemByName(string memberName)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// Name returns null when there is no match, and that null is turned into the
				// not-found exception here.
				ProjectRole result = Name(memberName);
				if (result == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return result;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		[DispId(50003)]
		[Description("Tests if the member with the name is contained in this collection.")]
		public Boolean ContainsName(String name)
		{
			return Name(name) != null;
		}
		/// <summary>
		/// Linear case-insensitive search by name. It returns null for a null argument or no match,
		/// and the first match in enumeration order otherwise.
		/// </summary>
		private ProjectRole Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			ProjectRole result = null;
			ProjectRolesEnumerator enumerator = GetStrongEnumerator();
			while (enumerator.MoveNext())
			{
				result = enumerator.Current;
				// Both sides are upper-cased, so "admin" matches "ADMIN". Members with a null name
				// are skipped instead of throwing.
				if (result != null && result.Name != null && result.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return result;
				}
			}
			return null;
		}

		[DispId(50005)]
		[Description("Returns the deleted ProjectRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		public ProjectRoles Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The trash view is a separate read-only collection with no parent. It shares this
				// collection's root and is flagged as trash.
				ProjectRoles result = new ProjectRoles(null, true);
				result.m_isTrash = true;
				result.SetRoot(Root);
				foreach (System.Collections.DictionaryEntry obj in m_trashcan)
				{
					ProjectRole item = (ProjectRole)obj.Value;
					if (item != null)
					{
						// Entries are keyed by each member's Identification, the same Guid key the
						// main collection uses. Null trashcan entries are dropped.
						result.m_Collection.Add(item.Identification(), item);
					}
				}
				// If nothing is cached in memory, the trash view is loaded from the store with
				// Refresh(true). The loaded members are written back into m_trashcan, so later
				// calls reuse them instead of refreshing again.
				if (result.Count == 0)
				{
					try
					{
						result.Refresh(true);
						foreach (DataObjectBase _db in result)
						{
							m_trashcan[_db.Identification()] = _db;
						}
					}
					catch (Exception e)
					{
						// A failed refresh is only logged. The result stays empty, so the method
						// returns null instead of throwing.
						Log.LOG.WriteError(e);
					}
				}
				// Callers get null, never an empty collection, when the trashcan has no members.
				return result.Count == 0 ? null : result;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		[ComVisible(false)]
		public override string ObjectType()
		{
			return ProjectRole.OBJECT_TYPE;
			}
		/// <summary>
		/// Names the row column that CreateMember parses into each member's Guid key.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return ProjectRole.MEMBER_ID;
		}
		internal override bool IsSsoMember()
		{
			return ProjectRole.OBJECTGROUP_SSO;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <summary>
		/// Turns one data row into a member: it parses the ID column into a Guid, gets the object
		/// from the root factory, loads its fields, then applies the row's stamp status.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid ID = new System.Guid(dr[IdentificationColumn()].ToString());
			ProjectRole member = Root.Factory.CreateProjectRole(ID, this, IsReadOnly);
			if (member != null)
			{
				// The row data is applied only when the member is not valid or not checked out, so
				// a valid checked-out member keeps its in-memory edits.
				if (!member.IsValid || !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
			}
			// Any failure while reading StampStatus or initializing status is ignored, and the
			// member is still returned.
			try
			{
				EObjectStatus stamp = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(stamp, false);
				member.PostInitialize();
			}
			catch (System.Exception)
			{
			}
			return member;
		}
		[DispId(50010)]
		[Description("Create a new ProjectRole object and add it to the collection")]
		public ProjectRole Add()
		{
			try
			{
				OnAccess();
				ProjectRole result = null;
				if (!IsReadOnly)
				{
					System.Guid ID = System.Guid.NewGuid();
					ProjectRole member = Root.Factory.CreateProjectRole(ID, this, IsReadOnly);
					if (member != null)
					{
						member.InitStatus(EObjectStatus.New, true);
						// The type is compared exactly, so the project link is set only when the
						// parent's runtime type is Project itself.
						if (m_Parent.GetType() == typeof(Project))
						{
							member.Project = (Project)m_Parent;
						}
						member.PostInitialize();
						AddMemberToCollection(member);
						result = member;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return result;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		/// <summary>
		/// Thin typed wrapper over the non-generic enumerator. It casts each value to ProjectRole
		/// and forwards MoveNext and Reset unchanged.
		/// </summary>
		internal class ProjectRolesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public ProjectRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public Boolean MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ProjectRole Current
			{
				get
				{
					Object obj = baseEnumerator.Current;
					return (ProjectRole)obj;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// The collection object for data type ProjectRolePermission
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("The collection object for data type ProjectRolePermission")]
	[Guid("55446d35-60b3-4ad9-9e66-222ca8cb451c")]
	[ComVisible(true)]
	public class ProjectRolePermissions : DataCollectionBase
	{
		protected internal ProjectRolePermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}
		/// <summary>
		/// Same access checks as the role collection's enumerator, wrapped in the permission-typed
		/// enumerator.
		/// </summary>
		internal ProjectRolePermissionsEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectRolePermissionsEnumerator(m_Collection.Values.GetEnumerator());
		}
		/// <summary>
		/// Returns a ProjectRolePermission object by key. the function returns an exception if the key does not exist.
		/// </summary>
		/// <returns>ProjectRolePermission object or exception</returns>
		[DispId(50000)]
		[Description("Returns a ProjectRolePermission object by key. the function returns an exception if the key does not exist.")]
		public ProjectRolePermission ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// A malformed key string makes the Guid constructor throw. That error is wrapped
				// in COMTreeException like a missing member.
				object obj = m_Collection[new System.Guid(key)];
				if (obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ProjectRolePermission)obj;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		internal ProjectRolePermission ItemByGuid(System.Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_Collection[key];
				if (obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ProjectRolePermission)obj;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		/// <summary>
		/// Returns a ProjectRolePermission object by numeric index. The function returns null if no ProjectRolePermission object with the given index was found.
		/// </summary>
		/// <returns>ProjectRolePermission object or null</returns>
		[DispId(50001)]
		[Description("Returns a ProjectRolePermission object by numeric index. The function returns null if no ProjectRolePermission object with the given index was found.")]
		public ProjectRolePermission Item(System.Int32 Index)
		{
			try
			{
				// Zero-based position in enumeration order, found by a linear walk. An
				// out-of-range Index returns null.
				int currentCounter = -1;
				ProjectRolePermission result = null;
				ProjectRolePermissionsEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					currentCounter++;
					result = enumerator.Current;
					if (currentCounter == Index)
					{
						return result;
					}
				}
				return null;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		[DispId(50005)]
		[Description("Returns the deleted ProjectRolePermissions which were moved to the trashcan. A checkin empties the trashcan.")]
		public ProjectRolePermissions Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// Builds a read-only trash view the same way as the role collection. It copies the
				// in-memory trashcan, or falls back to a store refresh whose results are cached in
				// m_trashcan.
				ProjectRolePermissions result = new ProjectRolePermissions(null, true);
				result.m_isTrash = true;
				result.SetRoot(Root);
				foreach (System.Collections.DictionaryEntry obj in m_trashcan)
				{
					ProjectRolePermission item = (ProjectRolePermission)obj.Value;
					if (item != null)
					{
						result.m_Collection.Add(item.Identification(), item);
					}
				}
				if (result.Count == 0)
				{
					try
					{
						result.Refresh(true);
						foreach (DataObjectBase _db in result)
						{
							m_trashcan[_db.Identification()] = _db;
						}
					}
					catch (Exception e)
					{
						Log.LOG.WriteError(e);
					}
				}
				// A refresh failure is logged and leaves the view empty, so the method returns
				// null.
				return result.Count == 0 ? null : result;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		[ComVisible(false)]
		public override string ObjectType()
		{
			// This type string is what the not-found and read-only exceptions thrown in this
			// collection receive from ObjectType.
			return "ProjectOrModelRolePermission";
			}
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		internal override bool IsSsoMember()
		{
			return false;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <summary>
		/// Same row-to-member flow as the role collection: parse the ID into a Guid, use the
		/// factory, refresh only members that are not valid or not checked out, then apply the
		/// stamp status and ignore any failure there.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid ID = new System.Guid(dr[IdentificationColumn()].ToString());
			ProjectRolePermission member = Root.Factory.CreateProjectRolePermission(ID, this, IsReadOnly);
			if (member != null)
			{
				if (!member.IsValid || !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
			}
			try
			{
				EObjectStatus stamp = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(stamp, false);
				member.PostInitialize();
			}
			catch (System.Exception)
			{
			}
			return member;
		}
		[DispId(50010)]
		[Description("Create a new ProjectRolePermission object and add it to the collection")]
		public ProjectRolePermission Add()
		{
			try
			{
				OnAccess();
				ProjectRolePermission result = null;
				if (!IsReadOnly)
				{
					System.Guid ID = System.Guid.NewGuid();
					ProjectRolePermission member = Root.Factory.CreateProjectRolePermission(ID, this, IsReadOnly);
					if (member != null)
					{
						member.InitStatus(EObjectStatus.New, true);
						// The new permission is linked to its role only when the parent's exact
						// runtime type is ProjectRole.
						if (m_Parent.GetType() == typeof(ProjectRole))
						{
							member.ProjectRole = (ProjectRole)m_Parent;
						}
						member.PostInitialize();
						AddMemberToCollection(member);
						result = member;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return result;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		internal class ProjectRolePermissionsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public ProjectRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public Boolean MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ProjectRolePermission Current
			{
				get
				{
					Object obj = baseEnumerator.Current;
					return (ProjectRolePermission)obj;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// ProjectRoleAuthorizationObjectHistory containing an old version of ProjectRoleAuthorizationObject 
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("ProjectRoleAuthorizationObjectHistory containing an old version of ProjectRoleAuthorizationObject ")]
	[Guid("bfd4847c-7d0c-4a2e-8f6f-54bfe32640e0")]
	[ComVisible(true)]
	public class ProjectRoleAuthorizationObjectHistory : HistoryBase
	{
		/// <summary>
		/// These three Guids are filled only by RefreshMember from a history row. Each property
		/// getter first runs GetMembers when the record is not Loaded.
		/// </summary>
		private System.Guid m_ID;
		private System.Guid m_IDRole;
		private System.Guid m_IDAuthorizationObject;
		internal ProjectRoleAuthorizationObjectHistory(Root root, DataObjectBase Parent) : base(root, Parent)
		{
		}
		/// <summary>
		/// Reads the ID, IDRole and IDAuthorizationObject columns through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
		}

		/// <summary>
		/// ID of the object
		/// </summary>
		[DispId(100)]
		[Description("ID of the object")]
		public string ID
		{
			get
			{
				try
				{
					// Loads the record on first access, so the value returned below reflects the
					// stored row and not the default Guid.
					if (!Loaded)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
		/// <summary>
		/// Referenced ID of the project or model role
		/// </summary>
		[DispId(110)]
		[Description("Referenced ID of the project or model role")]
		public string IDRole
		{
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_IDRole.ToString();
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
		/// <summary>
		/// Referenced ID of the authorization object
		/// </summary>
		[DispId(120)]
		[Description("Referenced ID of the authorization object")]
		public string IDAuthorizationObject
		{
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_IDAuthorizationObject.ToString();
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
	}
	/// <summary>
	/// Role for project or a model
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("Role for project or a model")]
	[Guid("910eec29-072a-4d02-a6c6-99abbc4525b2")]
	[ComVisible(true)]
	public class ProjectRole : DataObjectBase
	{
		#region constants
		/// <summary>
		/// Column names shared by RefreshMember, UpdateMember and IdentificationColumn. OBJECT_TYPE
		/// is also used by the role collection and by ObjectName.
		/// </summary>
		internal const String OBJECT_TYPE = "ProjectOrModelRole";
		internal const Boolean OBJECTGROUP_SSO = false;
		internal const String MEMBER_ID = "ID";
		internal const String MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const String MEMBER_NAME = "Name";
		internal const String MEMBER_DESCRIPTION = "Description";
		internal const String MEMBER_CHILDORDER = "ChildOrder";
		#endregion
		private System.Guid m_ID;
		private System.Guid m_IDProjectOrModel;
		private string m_Name = String.Empty;
		private string m_Description;
		/// <summary>
		/// Starts with DoubleValue.DefaultValue. A database null in ChildOrder is represented by
		/// SetNull, not by replacing the object.
		/// </summary>
		private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);
		/// <summary>
		/// Both child collections are created on first access through their properties and stay
		/// cached until Clear sets them back to null.
		/// </summary>
		private ProjectRolePermissions m_RolePermissions;
		private ProjectRoleAuthorizationObjects m_RoleAuthorizationObjects;
		protected internal ProjectRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		[ComVisible(false)]
		public override System.Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}
		internal override String IdentificationColumn()
		{
			return MEMBER_ID;
		}
		internal override Boolean IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}
		internal override Boolean MultipleParentType()
		{
			return true;
		}
		[ComVisible(false)]
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}
		[ComVisible(false)]
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		[ComVisible(false)]
		public static string ObjectName()
		{
			return ProjectRole.OBJECT_TYPE;
		}
		/// <summary>
		/// A role with an empty Guid has no stored children, so there is nothing to refresh. Only
		/// child collections that were already created are force-refreshed. Ones never accessed are
		/// left to load on demand.
		/// </summary>
		protected override void RefreshCollections()
		{
			String id = ID;
			if (id == System.Guid.Empty.ToString())
			{
				return;
			}
			if (m_RolePermissions != null)
			{
				m_RolePermissions.ForceRefresh();
			}
			if (m_RoleAuthorizationObjects != null)
			{
				m_RoleAuthorizationObjects.ForceRefresh();
			}
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Resets every field except m_ID. Dropping the child collections makes the next property
		/// access rebuild them.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectOrModel = System.Guid.Empty;
			m_Name = String.Empty;
			m_Description = null;
			m_ChildOrder.SetNull();
			m_RolePermissions = null;
			m_RoleAuthorizationObjects = null;
		}
		/// <summary>
		/// Name is cast straight from the row. Description and ChildOrder are checked for DBNull
		/// and stored as null or as a null DoubleValue.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[ProjectRole.MEMBER_ID].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[ProjectRole.MEMBER_IDPROJECTORMODEL].ToString());
			m_Name = (String)dr[ProjectRole.MEMBER_NAME];
			if (!(dr[ProjectRole.MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (String)dr[ProjectRole.MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			if (!(dr[ProjectRole.MEMBER_CHILDORDER] is System.DBNull))
			{
				m_ChildOrder.Value = Convert.ToDouble(dr[ProjectRole.MEMBER_CHILDORDER]);
			}
			else
			{
				m_ChildOrder.SetNull();
			}
		}
		/// <summary>
		/// Fills arr by looking up each column's index in dt, so column order in the table does not
		/// matter. Lazy properties are loaded first so nothing is written from an unloaded state.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			if (!LazyLoaded())
			{
				LoadLazyProperties(true);
			}
			arr[dt.Columns.IndexOf(ProjectRole.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(ProjectRole.MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(ProjectRole.MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(ProjectRole.MEMBER_DESCRIPTION)] = m_Description;
			// A null ChildOrder becomes DBNull.Value in the row. Otherwise the numeric value is
			// written.
			if (!m_ChildOrder.Null)
			{
				arr[dt.Columns.IndexOf(ProjectRole.MEMBER_CHILDORDER)] = m_ChildOrder.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(ProjectRole.MEMBER_CHILDORDER)] = System.DBNull.Value;
			}
		}
		protected override void LoadLazy(DataRow dr, Boolean refresh)
		{
			if (!IsValid)
			{
				return;
			}
		}

		/// <summary>
		/// Saves the role when it is checked out or new, then updates the authorization objects,
		/// then the permissions, and stops with false at the first step that fails. An invalid role
		/// skips all steps and reports true.
		/// </summary>
		internal override Boolean UpdateWithChildCollections(Boolean recursive, Boolean throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
					{
						return false;
					}
				}
				// Only child collections that were already created are updated, because unaccessed
				// ones are still null here.
				if (m_RoleAuthorizationObjects != null)
				{
					if (!m_RoleAuthorizationObjects.UpdateChilds(recursive, throwException))
					{
						return false;
					}
				}
				if (m_RolePermissions != null)
				{
					if (!m_RolePermissions.UpdateChilds(recursive, throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		/// <summary>
		/// read-only ID of the data object
		/// </summary>
		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID
		{
			get
			{
				return m_ID.ToString();
			}
		}
		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001)]
		[Description("Returns the parent object.")]
		public ProjectRoles Parent
		{
			get
			{
				OnAccess();
				return (ProjectRoles)m_Parent;
			}
		}
		/// <summary>
		/// return the ProjectRoleHistories collection
		/// </summary>

		[DispId(50002)]
		[Description("return the ProjectRoleHistories collection")]
		public ProjectRoleHistories History
		{
			get
			{
				try
				{
					// Each access builds a new history collection initialised from this role, so
					// results are never cached between calls.
					ProjectRoleHistories result = new ProjectRoleHistories(Root);
					result.Init(this);
					return result;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
		/// <summary>
		/// Referenced ID of either project or any model
		/// </summary>
		[DispId(110)]
		[Description("Referenced ID of either project or any model")]
		public Project Project
		{
			get
			{
				try
				{
					// Each call builds a new Projects collection filtered to this one uppercase
					// ID, then picks that project by Guid. An empty reference throws
					// EmptyMemberPropertyException, wrapped in COMTreeException.
					if (m_IDProjectOrModel != System.Guid.Empty)
					{
						Projects collection = Root.Factory.CreateProjects(null, IsReadOnly);
						collection.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
						return collection.ItemByGuid(m_IDProjectOrModel);
					}
					else
					{
						throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Project");
					}
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
			set
			{
				try
				{
					// When CanChange returns false, the assignment is skipped with no error.
					if (CanChange(true))
					{
						if (value != null)
						{
							// The project must come from the same root. Otherwise
							// InconsistentMemberPropertyException reports both CosIDs.
							if (Root == value.Root)
							{
								m_IDProjectOrModel = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("Project");
						}
						// This is reached only after a successful assignment, because the null and
						// root checks throw before it.
						SetChanged();
					}
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
		/// <summary>
		/// Unique name of the role within the parent
		/// </summary>
		[DispId(120)]
		[Description("Unique name of the role within the parent")]
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				// The name is stored without any uniqueness check here. The change is recorded
				// only when CanChange allows it.
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Description of the role
		/// </summary>
		[DispId(130)]
		[Description("Description of the role")]
		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// ChildOrder for the ranking of roles in case of preferred role
		/// </summary>
		[DispId(140)]
		[Description("ChildOrder for the ranking of roles in case of preferred role")]
		public DoubleValue ChildOrder
		{
			get
			{
				OnAccess();
				return m_ChildOrder;
			}
			set
			{
				if (CanChange(true))
				{
					m_ChildOrder = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Returns the main ProjectRolePermissions collection.
		/// </summary>
		[DispId(108700)]
		[Description("Returns the main ProjectRolePermissions collection.")]
		public ProjectRolePermissions ProjectRolePermissions
		{
			get
			{
				try
				{
					// Created only once and only for a role with a non-empty ID. Before that, the
					// getter returns null. The filter selects permission rows whose IDRole equals
					// this role's uppercase Guid.
					if (m_RolePermissions == null && Identification() != System.Guid.Empty)
					{
						m_RolePermissions = Root.Factory.CreateProjectRolePermissions(this, IsReadOnly);
						m_RolePermissions.Init(DataObjectBase.WC_PREFIX + "IDRole='" + Identification().ToString().ToUpper() + "'");
					}
					return m_RolePermissions;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
		/// <summary>
		/// Returns the main ProjectRoleAuthorizationObjects collection.
		/// </summary>
		[DispId(105400)]
		[Description("Returns the main ProjectRoleAuthorizationObjects collection.")]
		public ProjectRoleAuthorizationObjects ProjectRoleAuthorizationObjects
		{
			get
			{
				try
				{
					// Same lazy pattern as the permissions: one cached collection filtered by
					// IDRole, and null while the role has an empty ID.
					if (m_RoleAuthorizationObjects == null && Identification() != System.Guid.Empty)
					{
						m_RoleAuthorizationObjects = Root.Factory.CreateProjectRoleAuthorizationObjects(this, IsReadOnly);
						m_RoleAuthorizationObjects.Init(DataObjectBase.WC_PREFIX + "IDRole='" + Identification().ToString().ToUpper() + "'");
					}
					return m_RoleAuthorizationObjects;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
	}
}
