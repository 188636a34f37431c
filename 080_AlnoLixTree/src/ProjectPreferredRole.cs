/*
 * Represents one row linking a project or model, an authorization object and a role, kept inside a
 * ProjectPreferredRoles parent collection. RefreshMember reads the four GUID columns into fields,
 * and UpdateMember writes them back into an object array laid out by a DataTable's columns. Each
 * of the three typed reference properties looks its GUID up in Root().Cache first; otherwise it
 * initializes a fresh collection filtered by that ID and indexes it. Their setters pass through
 * CanChange, require a non-null value from the same Root, store its Identification, and then call
 * SetChanged.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
namespace AlnoLix.Tree
{
    #region ProjectPreferredRole class
    /// <summary>
    /// Lazy loading is switched off, so RefreshMember reads all four fields from the row at once.
    /// </summary>
    public class ProjectPreferredRole : DataObjectBase
    {
        #region CTor/DTor
        protected internal ProjectPreferredRole(DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
        {
        }
        #endregion CTor/DTor
        //Member variables
        Guid m_ID;

        Guid m_IDProjectOrModel;
        Guid m_IDAuthorizationObject;
        Guid m_IDRole;


        internal const string CLASSNAME = "ProjectPreferredRole";
        /// <summary>
        /// OBJECT_TYPE differs from CLASSNAME and is the string both ObjectType() and ObjectName()
        /// report for this object.
        /// </summary>
        internal const string OBJECT_TYPE = "PreferredModelRoleAuthorizationObject";
        internal const bool OBJECTGROUP_SSO = false;
        /// <summary>
        /// The new modifier hides a MEMBER_ID inherited from the base class; members of this class
        /// use this constant.
        /// </summary>
        internal new const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
        internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
        internal const string MEMBER_IDROLE = "IDRole";


        //Property accessors for Members (by Member)
        public static string Property_ID
        {
            // The static Property_* getters hand out the internal column name constants, so
            // callers outside the assembly can name members by column.
            get
            {
                return (MEMBER_ID);
            }
        }
        public static string Property_IDProjectOrModel
        {
            get
            {
                return (MEMBER_IDPROJECTORMODEL);
            }
        }
        public static string Property_IDAuthorizationObject
        {
            get
            {
                return (MEMBER_IDAUTHORIZATIONOBJECT);
            }
        }
        public static string Property_IDRole
        {
            get
            {
                return (MEMBER_IDROLE);
            }
        }


        #region Abstracts and Members from DataObjectBase
        #region abstracts
        /// <summary>
        /// Returns the four column names in a fixed order: ID, IDProjectOrModel,
        /// IDAuthorizationObject, IDRole. A new StringCollection is built on every call, so a
        /// caller can modify it without affecting this object.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection(){MEMBER_ID, MEMBER_IDPROJECTORMODEL, MEMBER_IDAUTHORIZATIONOBJECT, MEMBER_IDROLE  };
        }
        public override Guid Identification()
        {
			return this.m_ID;
        }
        /// <summary>
        /// Sets the identity directly, with no CanChange or SetChanged, so changing the ID this way
        /// does not mark the object as changed.
        /// </summary>
        internal override void Identification(Guid ID)
        {
			this.m_ID = ID;
        }
        internal override string IdentificationColumn()
        {
            return(MEMBER_ID);
        }
        internal override bool IsSsoMember()
        {
            return(OBJECTGROUP_SSO);
        }
        internal override bool MultipleParentType()
        {
            //just told the core is a mutilparent typed object (also the DataProviders get this information
            return true;
        }
        /// <summary>
        /// Returns string.Empty because none of the four data members is a name column.
        /// </summary>
        public override string IdentificationName()
        {
            return string.Empty;
        }
        public override string ObjectType()
        {
            return (OBJECT_TYPE);
        }
        public static string ObjectName()
        {
            return (OBJECT_TYPE);
        }
        protected override void RefreshCollections()
        {
            if (this.ID == Guid.Empty) return;
           
        }
        protected override bool MakeNameUnique()
        {
            return false;
        }
       
       
        /// <summary>
        /// Resets the three reference GUIDs after base.Clear but leaves m_ID untouched, so the
        /// object keeps its identity when its data is cleared.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();

            m_IDProjectOrModel = Guid.Empty;
            m_IDAuthorizationObject = Guid.Empty;
            m_IDRole = Guid.Empty;
        }
        internal override bool SupportLazyLoading()
        {
            // the same of LazyLoading, usefull for VersionObjects because they hasn't LasyLoading, but 
            //the Loading properties are not set independently.
            return false;
        }
        /// <summary>
        /// Each cell is converted with ToString before DWConvertion.ToGuid. All four columns must
        /// exist in the row, or the DataRow indexer throws ArgumentException.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            //remark: a member cannot contains DBNull-values, so a check "dr[xyz] is DBNull" is not needed
            this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());

			this.m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			this.m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			this.m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
		}
        /// <summary>
        /// Writes each field at its column's position in dt. DataColumnCollection.IndexOf returns
        /// -1 for a missing column, and indexing arr with -1 throws IndexOutOfRangeException.
        /// Example: with dt columns ordered IDRole, ID, IDAuthorizationObject, IDProjectOrModel,
        /// m_IDRole lands in arr[0] and m_ID in arr[1].
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;

            arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = this.m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = this.m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = this.m_IDRole;
		}
        protected override void UpdateMemberFinished()
        {
        }
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (!IsValid)
            {
            }
        }
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }
       
        #endregion abstracts
        #region Child Management
        /// <summary>
        /// Only valid objects that are checked out or new are written through Update. The result is
        /// false only when that Update fails; invalid or unchanged objects return true without any
        /// write.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!this.Update(throwException)) return false;
                }
            }
            return true;
        }
        #endregion Child Management
        #endregion Abstracts and Members from DataObjectBase

        #region Accessors
        /// <summary>
        /// Unlike Parent, this getter does not call OnAccess and returns the field as currently
        /// held.
        /// </summary>
        public Guid ID
        {
			get
			{
                return this.m_ID;
			}
        }
		public ProjectPreferredRoles Parent
		{
			get
			{
				OnAccess();
				return (ProjectPreferredRoles)this.m_Parent;
			}
		}
		/// <summary>
		/// Each read calls the factory again with this object's Root and itself, so keep the result
		/// in a variable when iterating instead of reading the property repeatedly.
		/// </summary>
		public ProjectPreferredRoleHistories History
		{
            get
            {
                return this.Root().Factory.CreateProjectPreferredRoleHistories(this.Root(), this);
            }
		}
        //Only IDs Access
		public Guid ProjectID
		{
            get
            {
                return this.m_IDProjectOrModel;
            }
            // The internal setter assigns the GUID directly, bypassing the CanChange gate, the
            // Root check and SetChanged that the Project setter applies.
            internal set
            {
                this.m_IDProjectOrModel = value;
            }
        }
		public Project Project
		{
			get
			{
                // An empty GUID means no project is linked, and reading the property then throws
                // EmptyMemberPropertyException instead of returning null.
                if (m_IDProjectOrModel != Guid.Empty)
                {
                    // A cache hit that is not a Project is not returned; the getter falls through
                    // to building a collection.
                    ITreeBase obj = this.Root().Cache.GetObject(m_IDProjectOrModel);
                    if (obj is Project)
                    {
                        return (Project)obj;
                    }	
					else
					{
						// Builds a parentless collection that carries this object's read-only
						// flag. It is filtered by WC_PREFIX followed by ID='<GUID in upper case>'
						// and then indexed by the same GUID, so the result is whatever the
						// Projects GUID indexer yields for that key.
						Projects objs = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
						return (objs)[m_IDProjectOrModel];
					}						
                }
                else
                {
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Project");
                }
            }
            set
            {
                // OnAccess runs first only when the Root allows setters to refresh members, so the
                // object may be loaded before CanChange is evaluated.
                if(this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                // When CanChange returns false, the null check, the Root check, the assignment and
                // SetChanged are all skipped, and the setter returns without error.
                if (this.CanChange(true))
                {
					if(value!=null)
					{
						// An object from another Root is rejected with
						// InconsistentMemberPropertyException, which carries both CosID values, so
						// a link cannot span two roots.
						if(this.Root() == value.Root())
						{
							this.m_IDProjectOrModel = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,this.ObjectType(), this.Root().CosID, value.Root().CosID );
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Project");
					}
                    // SetChanged is reached only after a successful assignment, because both
                    // failure branches throw.
                    SetChanged();
                }
            }
        }
		public Guid AuthorizationObjectID
		{
            get
            {
                return this.m_IDAuthorizationObject;
            }
            internal set
            {
                this.m_IDAuthorizationObject = value;
            }
        }
		/// <summary>
		/// Resolves like Project: an empty GUID throws, a cached AuthorizationObject is returned,
		/// and otherwise an AuthorizationObjects collection filtered by that ID is initialized and
		/// indexed.
		/// </summary>
		public AuthorizationObject AuthorizationObject
		{
			get
			{
                if (m_IDAuthorizationObject != Guid.Empty)
                {
                    ITreeBase obj = this.Root().Cache.GetObject(m_IDAuthorizationObject);
                    if (obj is AuthorizationObject)
                    {
                        return (AuthorizationObject)obj;
                    }	
					else
					{
						AuthorizationObjects objs = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return (objs)[m_IDAuthorizationObject];
					}						
                }
                else
                {
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
                }
            }
            // Uses the same guard order as the Project setter: optional OnAccess, CanChange, null
            // check, Root check, assignment, then SetChanged.
            set
            {
                if(this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
					if(value!=null)
					{
						if(this.Root() == value.Root())
						{
							this.m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,this.ObjectType(), this.Root().CosID, value.Root().CosID );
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
		public Guid ProjectRoleID
		{
            get
            {
                return this.m_IDRole;
            }
            internal set
            {
                this.m_IDRole = value;
            }
        }
		/// <summary>
		/// Resolution and the setter follow the same steps as Project, using m_IDRole and a
		/// ProjectRoles collection.
		/// </summary>
		public ProjectRole ProjectRole
		{
			get
			{
                if (m_IDRole != Guid.Empty)
                {
                    ITreeBase obj = this.Root().Cache.GetObject(m_IDRole);
                    if (obj is ProjectRole)
                    {
                        return (ProjectRole)obj;
                    }	
					else
					{
						ProjectRoles objs = this.Root().Factory.CreateProjectRoles(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						return (objs)[m_IDRole];
					}						
                }
                else
                {
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ProjectRole");
                }
            }
            set
            {
                if(this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
					if(value!=null)
					{
						if(this.Root() == value.Root())
						{
							this.m_IDRole = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,this.ObjectType(), this.Root().CosID, value.Root().CosID );
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ProjectRole");
					}
                    SetChanged();
                }
            }
        }
        #endregion Accessors	


    }
    #endregion ProjectPreferredRole class

}
