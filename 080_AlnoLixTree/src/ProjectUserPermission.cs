/*
 * Maps three database-backed records onto the tree's data-object model: a permission assignment
 * that links a permission, an authorization object and a project or model by GUID; a named
 * shared-string type with a description and an integer code; and a read-only history snapshot of a
 * shared string. For the two editable types, RefreshMember copies a DataRow into private fields.
 * Setters change those fields only when CanChange(true) allows, then call SetChanged. UpdateMember
 * writes the fields back into an object array laid out by the DataTable's columns. Reference
 * properties turn stored GUIDs into objects through the root's cache or a fresh query.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Collections.Specialized;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Link record whose only identity is the ID GUID. SupportLazyLoading returns false, so every
    /// field is filled by RefreshMember at once and LoadLazy has nothing to do.
    /// </summary>
    public class ProjectUserPermission : DataObjectBase
    {
        internal const string CLASSNAME = "ProjectUserPermission";

        /// <summary>
        /// ObjectType and ObjectName both return this string, so instances and the static lookup
        /// report the same type name, which differs from CLASSNAME.
        /// </summary>
        internal const string OBJECT_TYPE = "ProjectOrModelUserPermission";
        internal const bool OBJECTGROUP_SSO = false;

        /// <summary>
        /// Column names in the backing table. RefreshMember reads exactly these four, UpdateMember
        /// writes them, and DataMembers lists them in the same order.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPERMISSION = "IDPermission";
        internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
        internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";

        /// <summary>
        /// Public read-only views of the column names, for callers that must name a column without
        /// access to the internal constants.
        /// </summary>
        public static string Property_ID { get { return ProjectUserPermission.MEMBER_ID; } }
        public static string Property_IDPermission { get { return ProjectUserPermission.MEMBER_IDPERMISSION; } }
        public static string Property_IDAuthorizationObject { get { return ProjectUserPermission.MEMBER_IDAUTHORIZATIONOBJECT; } }
        public static string Property_IDProjectOrModel { get { return ProjectUserPermission.MEMBER_IDPROJECTORMODEL; } }

        /// <summary>
        /// A new collection is built on every call, so a caller may change the result without
        /// affecting later calls.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection { ProjectUserPermission.MEMBER_ID, ProjectUserPermission.MEMBER_IDPERMISSION, ProjectUserPermission.MEMBER_IDAUTHORIZATIONOBJECT, ProjectUserPermission.MEMBER_IDPROJECTORMODEL };
        }

        /// <summary>
        /// Guid.Empty means unset. The object-returning properties below throw
        /// EmptyMemberPropertyException for an empty reference ID instead of returning null.
        /// </summary>
        private System.Guid m_ID;
        private System.Guid m_IDPermission;
        private System.Guid m_IDAuthorizationObject;
        private System.Guid m_IDProjectOrModel;

        protected internal ProjectUserPermission(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Returns the key without calling OnAccess, unlike Parent. It reflects whatever
        /// RefreshMember or Identification(Guid) last stored.
        /// </summary>
        public override System.Guid Identification()
        {
            return m_ID;
        }

        /// <summary>
        /// Stores the key directly, without CanChange or SetChanged.
        /// </summary>
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return ProjectUserPermission.MEMBER_ID;
        }

        internal override bool IsSsoMember()
        {
            return false;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// The type has no name column, so the identification name is always empty, and
        /// MakeNameUnique below returns false.
        /// </summary>
        public override string IdentificationName()
        {
            return string.Empty;
        }

        public override string ObjectType()
        {
            return ProjectUserPermission.OBJECT_TYPE;
        }

        public static string ObjectName()
        {
            return ProjectUserPermission.OBJECT_TYPE;
        }

        /// <summary>
        /// Nothing to refresh: the object holds only GUID references, which the properties below
        /// resolve on demand.
        /// </summary>
        protected override void RefreshCollections()
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Resets the three reference IDs to Guid.Empty. m_ID is not touched here, so the object
        /// keeps its key.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
                m_IDPermission = System.Guid.Empty;
                m_IDAuthorizationObject = System.Guid.Empty;
                m_IDProjectOrModel = System.Guid.Empty;
        }

		internal override bool SupportLazyLoading()
		{
		return false;
		}

        /// <summary>
        /// Each cell is turned into text and parsed by DWConvertion.ToGuid. The row must contain
        /// all four columns, because the DataRow indexer throws for an unknown column name.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
                m_ID = DWConvertion.ToGuid(dr[ProjectUserPermission.MEMBER_ID].ToString());
                m_IDPermission = DWConvertion.ToGuid(dr[ProjectUserPermission.MEMBER_IDPERMISSION].ToString());
                m_IDAuthorizationObject = DWConvertion.ToGuid(dr[ProjectUserPermission.MEMBER_IDAUTHORIZATIONOBJECT].ToString());
                m_IDProjectOrModel = DWConvertion.ToGuid(dr[ProjectUserPermission.MEMBER_IDPROJECTORMODEL].ToString());

        }

        /// <summary>
        /// Positions are found by column name, so dt may use any column order.
        /// DataColumnCollection.IndexOf returns -1 for a missing column, which makes the array
        /// assignment throw, so dt must contain all four columns.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
                arr[dt.Columns.IndexOf(ProjectUserPermission.MEMBER_ID)] = m_ID;
                arr[dt.Columns.IndexOf(ProjectUserPermission.MEMBER_IDPERMISSION)] = m_IDPermission;
                arr[dt.Columns.IndexOf(ProjectUserPermission.MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
                arr[dt.Columns.IndexOf(ProjectUserPermission.MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;

        }

        protected override void UpdateMemberFinished()
        {
        }

        /// <summary>
        /// The invalid-object check is the only step, because lazy loading is switched off for this
        /// type.
        /// </summary>
        protected override void  LoadLazy(DataRow dr, bool refresh)
        {
            if (!IsValid)
                return;
        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }
        /// <summary>
        /// Saves only when the object is valid and either checked out or new. In every other case
        /// it reports success without calling Update, and the recursive flag is not read. Example:
        /// a valid, checked-out object whose Update(false) returns false makes this return false.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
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
        /// OnAccess runs before the stored parent collection is cast to ProjectUserPermissions.
        /// </summary>
        public ProjectUserPermissions Parent
        {
            get
            {
                OnAccess();
                return (ProjectUserPermissions)m_Parent;
            }
        }
		/// <summary>
		/// Each read asks the root's factory for a new history collection for this object. Nothing
		/// is cached here, so keep the result when reading it more than once.
		/// </summary>
		public ProjectUserPermissionHistories History
		{
			get
			{
				return Root().Factory.CreateProjectUserPermissionHistories(Root(), this);
			}
		}

        /// <summary>
        /// The internal setter stores the ID directly. It skips CanChange, the same-root check and
        /// SetChanged, which the Permission setter applies.
        /// </summary>
        public System.Guid PermissionID
        {
            get
            {
                return m_IDPermission;
            }
            internal set
            {
                m_IDPermission = value;
            }
        }
        public Permission Permission
        {
            get
            {
                // An empty ID falls through to the exception at the end. A cached object with this
                // ID is used only if it really is a Permission. Otherwise a new parentless
                // Permissions collection with this object's read-only flag is initialised with a
                // filter on the upper-cased ID, and the member is taken from it by key.
                if (m_IDPermission != System.Guid.Empty)
                {
                    ITreeBase ob = Root().Cache.GetObject(m_IDPermission);
                    if (ob is Permission)
                    {
                        return (Permission)ob;
                    }
                    else
                    {
                        Permissions col = Root().Factory.CreatePermissions(null, this.IsReadOnly);
                        col.Init(WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
                        return col[m_IDPermission];
                    }
                }
                throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Permission");
            }
            set
            {
                // Whether OnAccess runs before the change depends on the root's
                // AllowSetterToRefreshMember flag.
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                // When CanChange(true) refuses, the setter does nothing at all, not even the null
                // check. A null value throws DWCoreEmptyArgumentException, and a value from
                // another root throws InconsistentMemberPropertyException naming both roots'
                // CosID. Only the value's ID is stored, not the object.
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDPermission = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("Permission");
                    }
                    // Reached only after the ID was stored, because both failure branches throw.
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// The internal setter writes the ID without CanChange, the root check or SetChanged.
        /// </summary>
        public System.Guid AuthorizationObjectID
        {
            get
            {
                return m_IDAuthorizationObject;
            }
            internal set
            {
                m_IDAuthorizationObject = value;
            }
        }
        public AuthorizationObject AuthorizationObject
        {
            get
            {
                // Resolved as in Permission: cache hit of the right type first, otherwise a fresh
                // AuthorizationObjects collection filtered on the upper-cased ID.
                if (m_IDAuthorizationObject != System.Guid.Empty)
                {
                    ITreeBase ob = Root().Cache.GetObject(m_IDAuthorizationObject);
                    if (ob is AuthorizationObject)
                    {
                        return (AuthorizationObject)ob;
                    }
                    else
                    {
                        AuthorizationObjects col = Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
                        col.Init(WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
                        return col[m_IDAuthorizationObject];
                    }
                }
                throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
            }
            // Same checks and order as the Permission setter: optional OnAccess, CanChange gate,
            // null and same-root checks, then SetChanged.
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDAuthorizationObject = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("AuthorizationObject");
                    }
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Holds the project-or-model reference. The internal setter bypasses change tracking just
        /// like PermissionID's.
        /// </summary>
        public System.Guid ProjectID
        {
            get
            {
                return m_IDProjectOrModel;
            }
            internal set
            {
                m_IDProjectOrModel = value;
            }
        }
        public Project Project
        {
            get
            {
                // Resolved as in Permission, against Projects. The Projects key indexer returns
                // null for a missing member unless the root's IndexerThrowsException flag is set,
                // in which case it throws.
                if (m_IDProjectOrModel != System.Guid.Empty)
                {
                    ITreeBase ob = Root().Cache.GetObject(m_IDProjectOrModel);
                    if (ob is Project)
                    {
                        return (Project)ob;
                    }
                    else
                    {
                        Projects col = Root().Factory.CreateProjects(null, this.IsReadOnly);
                        col.Init(WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
                        return col[m_IDProjectOrModel];
                    }
                }
                throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Project");
            }
            // Same validation sequence as the other reference setters; a refused CanChange leaves
            // the ID unchanged and raises nothing.
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDProjectOrModel = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("Project");
                    }
                    SetChanged();
                }
            }
        }
    }

    /// <summary>
    /// Named type entry with a free-text description and an integer code in the Enum column. Unlike
    /// ProjectUserPermission, its IdentificationName is the Name value.
    /// </summary>
    public class ProjectSharedStringType : DataObjectBase
    {
        internal const string CLASSNAME = "ProjectSharedStringType";

        internal const string OBJECT_TYPE = "ProjectSharedStringType";
        internal const bool OBJECTGROUP_SSO = false;

        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_ENUM = "Enum";

        public static string Property_ID { get { return ProjectSharedStringType.MEMBER_ID; } }
        public static string Property_Name { get { return ProjectSharedStringType.MEMBER_NAME; } }
        public static string Property_Description { get { return ProjectSharedStringType.MEMBER_DESCRIPTION; } }
        public static string Property_Enum { get { return ProjectSharedStringType.MEMBER_ENUM; } }

        internal override StringCollection DataMembers()
        {
            return new StringCollection { ProjectSharedStringType.MEMBER_ID, ProjectSharedStringType.MEMBER_NAME, ProjectSharedStringType.MEMBER_DESCRIPTION, ProjectSharedStringType.MEMBER_ENUM };
        }

        private System.Guid m_ID;
        /// <summary>
        /// m_Name starts empty rather than null. m_Description stays null until it is set or read
        /// from a non-null column.
        /// </summary>
        private string m_Name = string.Empty;
        private string m_Description;
        private int m_Enum;

        protected internal ProjectSharedStringType(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        public override System.Guid Identification()
        {
            return m_ID;
        }

        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return ProjectSharedStringType.MEMBER_ID;
        }

        internal override bool IsSsoMember()
        {
            return false;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }
            

        /// <summary>
        /// OnAccess runs before the name is returned, unlike Identification().
        /// </summary>
        public override string IdentificationName()
        {
            OnAccess();
            return m_Name;
        }

        public override string ObjectType()
        {
            return ProjectSharedStringType.OBJECT_TYPE;
        }

        public static string ObjectName()
        {
            return ProjectSharedStringType.OBJECT_TYPE;
        }

        protected override void RefreshCollections()
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Returns the entry to its initial values: empty name, null description and code 0. m_ID
        /// is kept.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
                m_Name = string.Empty;
                m_Description = null;
                m_Enum = 0;
        }

		internal override bool SupportLazyLoading()
		{
		return false;
		}

        /// <summary>
        /// Name is cast straight to string, so DBNull in that column throws InvalidCastException.
        /// Description maps DBNull to null. Enum goes through Convert.ToInt32, which accepts any
        /// numeric column type.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
                m_ID = DWConvertion.ToGuid(dr[ProjectSharedStringType.MEMBER_ID].ToString());
                m_Name = (string)dr[ProjectSharedStringType.MEMBER_NAME];
                if (!(dr[ProjectSharedStringType.MEMBER_DESCRIPTION] is System.DBNull))
                {
                    m_Description = (string)dr[ProjectSharedStringType.MEMBER_DESCRIPTION];
                }
                else
                {
                    m_Description = null;
                }
                m_Enum = Convert.ToInt32(dr[ProjectSharedStringType.MEMBER_ENUM]);
        }

        /// <summary>
        /// Fields go to the positions named by dt's columns. As in
        /// ProjectUserPermission.UpdateMember, every one of the four columns must exist in dt.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
                arr[dt.Columns.IndexOf(ProjectSharedStringType.MEMBER_ID)] = m_ID;
                arr[dt.Columns.IndexOf(ProjectSharedStringType.MEMBER_NAME)] = m_Name;
                arr[dt.Columns.IndexOf(ProjectSharedStringType.MEMBER_DESCRIPTION)] = m_Description;
                arr[dt.Columns.IndexOf(ProjectSharedStringType.MEMBER_ENUM)] = m_Enum;
        }

        protected override void UpdateMemberFinished()
        {
        }

        protected override void  LoadLazy(DataRow dr, bool refresh)
        {
            if (!IsValid)
                return;
        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }
        /// <summary>
        /// Saves only a valid object that is checked out or new; otherwise returns true without
        /// calling Update.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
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


        public ProjectSharedStringTypes Parent
        {
            get
            {
                OnAccess();
                return (ProjectSharedStringTypes)m_Parent;
            }
        }

        /// <summary>
        /// Name, Description and Enum share one setter pattern: optional OnAccess per the root
        /// flag, then store and SetChanged only if CanChange(true). No null or uniqueness check is
        /// made, and MakeNameUnique returns false.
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
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Name = value;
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
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Description = value;
                    SetChanged();
                }
            }
        }
        public int Enum
        {
            get
            {
                OnAccess();
                return m_Enum;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Enum = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Reads the GUID attached to an enum member. The member is found by name through
        /// reflection, and the first attribute whose exact runtime type is
        /// EnumMetaIdentificationAttribute supplies the ID; subclasses are not matched. Guid.Empty
        /// comes back when no such attribute exists or the value has no named member. Example:
        /// (EProjectSharedStringType)999 has ToString() "999", so GetField returns null.
        /// </summary>
        public static System.Guid GetEnumID(EProjectSharedStringType enumKey)
        {
            System.Guid retVal = System.Guid.Empty;

            Type type = enumKey.GetType();
            System.Reflection.FieldInfo fieldInfo = type.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static);
            if (fieldInfo != null)
            {
                object[] attribs = fieldInfo.GetCustomAttributes(false);
                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        // The Guid constructor throws when the attribute's ID cannot be read as a
                        // GUID.
                        retVal = new System.Guid(((EnumMetaIdentificationAttribute)attribs[i]).ID);
                        break;
                    }
                }
            }
            return retVal;
        }
    }

    /// <summary>
    /// Read-only snapshot of a shared string with no setters. Each getter fills all fields on first
    /// use by calling GetMembers while Loaded is false.
    /// </summary>
    public class ProjectSharedStringHistory : HistoryBase
    {
        private System.Guid m_ID;
        private System.Guid m_IDProject;
        private string m_Name;
        private string m_Description;
        private System.Guid m_IDCreatorLanguage;
        private System.Guid m_IDProjectSharedStringType;

        internal ProjectSharedStringHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }

        /// <summary>
        /// Columns are named by literal strings here. ToGuid receives the raw cell rather than its
        /// text. Name must be non-null because of the direct string cast, while a DBNull
        /// Description becomes null.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
            m_Name = (string)dr["Name"];
            if (!(dr["Description"] is System.DBNull))
            {
                m_Description = (string)dr["Description"];
            }
            else
            {
                m_Description = null;
            }
            m_IDCreatorLanguage = DWConvertion.ToGuid(dr["IDCreatorLanguage"]);
            m_IDProjectSharedStringType = DWConvertion.ToGuid(dr["IDProjectSharedStringType"]);
        }

        public System.Guid ID
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
        public System.Guid IDProject
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDProject;
            }
        }
        public string Name
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_Name;
            }
        }
        public string Description
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_Description;
            }
        }
        public System.Guid IDCreatorLanguage
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDCreatorLanguage;
            }
        }
        public System.Guid IDProjectSharedStringType
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDProjectSharedStringType;
            }
        }
    }
}
