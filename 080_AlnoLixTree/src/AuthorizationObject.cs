using System;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

using AlnoLix.ServerAPI.Database;

using Torvodex.Common.Tools;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Authorization object
	/// </summary>
	/// <remarks>
	/// Represents a user or a security group
	/// </remarks>
	public class AuthorizationObject : DataObjectBase
	{
		#region CONSTANTS
        internal const string CLASSNAME = "AuthorizationObject";
		internal const string OBJECT_TYPE = "AuthorizationObject";
		internal const bool OBJECTGROUP_SSO = false;
		
		// member ids (must appear in same order as Dictionary)
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDAUTHORIZATIONOBJECTTYPE = "IDAuthorizationObjectType";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDENTITY = "Identity";
		internal const string MEMBER_ACTIVE = "Active";
		internal const string MEMBER_ADDEDBYLOGON = "AddedByLogon";
		#endregion CONSTANTS
        #region FIELDS
        // general data members
        private Guid m_ID = Guid.Empty;
		private Guid m_IDAuthorizationObjectType = Guid.Empty;
		private string m_Name = string.Empty;
		/// <summary>
		/// Description is the only member kept as null instead of empty, which mirrors a nullable
		/// column.
		/// </summary>
		private string m_Description = null;
		private string m_Identity = string.Empty;
		private bool m_Active = false;
		private bool m_AddedByLogon = false;
        #endregion FIELDS
        #region PROPERTY NAMES
        /// <summary>
        /// Gets the internal name of the property "ID"
        /// </summary>
        public static String Property_ID
        {
            get { return MEMBER_ID; }
        }
        /// <summary>
        /// Gets the internal name of the property "IDAuthorizationObjectType"
        /// </summary>
        public static String Property_IDAuthorizationObjectType
        {
            get { return MEMBER_IDAUTHORIZATIONOBJECTTYPE; }
        }
        /// <summary>
        /// Gets the internal name of the property "Name"
        /// </summary>
        public static String Property_Name
        {
            get { return MEMBER_NAME; }
        }
        /// <summary>
        /// Gets the internal name of the property "Description"
        /// </summary>
        public static String Property_Description
        {
            get { return MEMBER_DESCRIPTION; }
        }
        /// <summary>
        /// Gets the internal name of the property "Identity"
        /// </summary>
        public static String Property_Identity
        {
            get { return MEMBER_IDENTITY; }
        }
        /// <summary>
        /// Gets the internal name of the property "Active"
        /// </summary>
        public static String Property_Active
        {
            get { return MEMBER_ACTIVE; }
        }
        /// <summary>
        /// Gets the internal name of the property "AddedByLogon"
        /// </summary>
        public static String Property_AddedByLogon
        {
            get { return MEMBER_ADDEDBYLOGON; }
        }
        #endregion
        #region internal override StringCollection DataMembers()
        /// <summary>
        /// Gets the names of the data members of this object type
        /// </summary>
        internal override StringCollection DataMembers()
        {
            StringCollection members = new StringCollection();
            members.Add(MEMBER_ID);
            members.Add(MEMBER_IDAUTHORIZATIONOBJECTTYPE);
            members.Add(MEMBER_NAME);
            members.Add(MEMBER_DESCRIPTION);
            members.Add(MEMBER_IDENTITY);
            members.Add(MEMBER_ACTIVE);
            members.Add(MEMBER_ADDEDBYLOGON);
            return members;
        }
        #endregion

        #region CONSTRUCTORS

        #region protected internal AuthorizationObject(DataCollectionBase Parent,  bool ReadOnly) : base(Parent, ReadOnly)
        /// <summary>
        /// The instance of this object type can only be created by a factory method of a related object type
        /// </summary>
        protected internal AuthorizationObject(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}
		#endregion

		// methods
		#region public override Guid Identification()
		/// <summary>
		/// The ID 
		/// The ID is the unique identification of a AuthorizationObject.
		/// </summary>
		public override Guid Identification()
		{
			return m_ID;
		}
		#endregion
		#region internal override void Identification(Guid ID)
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		#endregion
		#region internal override string IdentificationColumn()
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		#endregion
		#region internal override bool IsSsoMember()
		internal override bool IsSsoMember()
		{
			return false;
		}
		#endregion
		#region internal override bool MultipleParentType()
		internal override bool MultipleParentType()
		{
			return true;
		}
		#endregion
		#region public override string IdentificationName()
		/// <summary>
		/// Gets the name of the given object.
		/// </summary>
		public override string IdentificationName() 
        {
			OnAccess();
			return m_Name;
		}
		#endregion
		#region public override string ObjectType()
		/// <summary>
		/// Gets the internal type identifier of the current object.
		/// </summary>
		public override string ObjectType() 
        {
			return AuthorizationObject.OBJECT_TYPE;
		}
        #endregion
        #region public static string ObjectName()
        /// <summary>
        /// Gets the internal type identifier of the current object.
        /// </summary>
        public static string ObjectName()
        {
            return AuthorizationObject.OBJECT_TYPE;
        }
        #endregion
        #region protected override void RefreshCollections()
        /// <summary>
		/// Performs code to update the member collections that childs of this object produced 
		/// </summary>
		protected override void RefreshCollections()
		{
		}
		#endregion
		#region protected override bool MakeNameUnique()
		/// <summary>
		/// Analyzes the object's name and adopt it to be unique if necessary
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		#endregion
		#region protected internal override void Clear()
		protected internal override void Clear()
		{
			// Base state is cleared first. The ID is kept so the object stays addressable, and
			// only the data members reset to their defaults.
			base.Clear();
			
			// general data members
			m_IDAuthorizationObjectType = Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_Identity = string.Empty;
			m_Active = false;
			m_AddedByLogon = false;
		}
		#endregion
		#region internal override bool SupportLazyLoading()
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		#endregion
		#region internal override void RefreshMember(DataRow dr)
        /// <summary>
		/// Reads the requested object data from the database.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// general fields

			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDAuthorizationObjectType = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECTTYPE].ToString());
			// Name and Identity are cast directly, so a DBNull in those columns throws. Only
			// Description is allowed to be null.
			m_Name = (string) dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull)) 
			{
				m_Description = (string) dr[MEMBER_DESCRIPTION];
			} 
			else 
			{
				m_Description = null;
			}
			m_Identity = (string) dr[MEMBER_IDENTITY];
			// The flags go through DWConvertion.ToBoolean, so the column type does not have to be
			// exactly bool.
			m_Active = DWConvertion.ToBoolean(dr[MEMBER_ACTIVE]);
			m_AddedByLogon = DWConvertion.ToBoolean(dr[MEMBER_ADDEDBYLOGON]);
		}

		#endregion
		#region protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
        /// <summary>
		/// Called once directly BEFORE the DataRow for Update/Add is given to the data layer via dataAdapter.Update.
		/// Sets the member values on the provided DataRow 
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// general properties
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECTTYPE)] = m_IDAuthorizationObjectType;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// A null Description is written as null into the array, not as DBNull.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDENTITY)] = m_Identity;
			arr[dt.Columns.IndexOf(MEMBER_ACTIVE)] = m_Active;
			arr[dt.Columns.IndexOf(MEMBER_ADDEDBYLOGON)] = m_AddedByLogon;
		}
		#endregion
		#region protected override void UpdateMemberFinished()
		/// <summary>
		/// Called once directly AFTER the DataRow for Update/Add has been saved to the data layer via dataAdapter.Update.
		/// </summary>
		protected override void UpdateMemberFinished()
		{ }
		#endregion
		#region protected override void LoadLazy(DataRow dr, bool refresh)
		/// <summary>
		/// Performs the given DataRow to a lazy property of an existing DWCore System object
		/// </summary>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}
		#endregion
		#region protected override void FreeUnchangedLazyProperties(bool recursive)
		/// <summary>
		/// releases lazy properties which are unchanged to save memory (these arrays require large memory!)
		/// overwrite this for optional release algoritms
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		#endregion
		#region internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		/// <summary>
		/// Updates the current object and if needed / allowed affects also the child objects
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid) 
			{
				// Only valid objects that are checked out or new are saved. Any other object
				// counts as successfully updated without writing.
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
		#endregion

		#region Object Model Interface

		#region Properties

		#region public Guid ID { get; }
		/// <summary>
		/// Gets the internal ID in the cosmos tree (read-only - cannot be changed by the client)
		/// </summary>
		/// <value>The unique ID of the object</value>
		/// <remarks>
		/// The ID is the unique identification of a AuthorizationObject
		/// </remarks>
		public Guid ID
		{
			get { return m_ID; }
		}
		#endregion
		#region public AuthorizationObjects Parent { get; }
		/// <summary>
		/// Gets a reference to the parent object
		/// </summary>
		/// <value>A read-only instance of AuthorizationObjects</value>
		public AuthorizationObjects Parent
		{
			get 
			{
				OnAccess();
				return (AuthorizationObjects) m_Parent; 
			}
		}
		#endregion
		#region public AuthorizationObjectHistories History { get; }
		/// <summary>
		/// Gets the history data objects for this object (record changes of important data objects)
		/// </summary>
		public AuthorizationObjectHistories History
		{
			get 
			{ 
                // Each access builds a new history collection through the factory, so the result
                // is not cached.
                return this.Root().Factory.CreateAuthorizationObjectHistories(this.Root(), this);
			}
		}
		#endregion
		#region General data members

		#region public EAuthorizationObjectType AuthorizationObjectTypeEnum
		/// <summary>
		/// Gets or sets the AuthorizationObjectType mapped to EAuthorizationObjectType. 
		/// </summary>
		/// <value>EAuthorizationObjectType</value>
		/// <remarks>
		/// If there is no equivalent item in the enum then EAuthorizationObjectType is set to Unknown. 
		/// </remarks>
		public EAuthorizationObjectType AuthorizationObjectTypeEnum
		{
			get 
			{
				OnAccess();

				// determine the available enumeration items
				Type values = typeof(EAuthorizationObjectType);
				// The stored type Guid is matched against the EnumMetaIdentificationAttribute on
				// each public enum field. The ID is compared in upper case, so the attribute IDs
				// must be upper-case strings to match.
				foreach (System.Reflection.FieldInfo fi in values.GetFields(System.Reflection.BindingFlags.Static |
					System.Reflection.BindingFlags.Public)) 
				{
					// process attributes of current enum item
					object[] attributes = fi.GetCustomAttributes(false);
					for (int j = 0; j < attributes.Length; j++) 
					{
						// look for attribute with our ID
						if ((attributes[j].GetType() == typeof(EnumMetaIdentificationAttribute)) &&
							(m_IDAuthorizationObjectType.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)attributes[j]).ID)) 
						{
							// A Guid with no matching attribute yields Unknown instead of
							// throwing.
							return (EAuthorizationObjectType) fi.GetValue(fi);
						}
					}
				}

				// attribute not found
				return EAuthorizationObjectType.Unknown;
			}
			set
			{
				// The setter marks the object changed for every matching attribute, and it does
				// nothing for an enum value without a field or attribute.
				if (this.Root().AllowSetterToRefreshMember) OnAccess(); 

				// look up attribute
				Type AuthorizationObjectTypeType = value.GetType();
				System.Reflection.FieldInfo fieldinfo = AuthorizationObjectTypeType.GetField(value.ToString(),
					System.Reflection.BindingFlags.Static |
					System.Reflection.BindingFlags.Public);
				if (CanChange(true) && fieldinfo != null) 
				{
					object[] attributes = fieldinfo.GetCustomAttributes(false);
					for (int j = 0; j < attributes.Length; j++) 
					{
						if (attributes[j].GetType() == typeof(EnumMetaIdentificationAttribute)) 
						{
							// save corresponding value of ID attribute
							m_IDAuthorizationObjectType = new Guid(((EnumMetaIdentificationAttribute)attributes[j]).ID);
							// mark object as changed
							SetChanged();
						}
					}
				}
			}
		}
		#endregion
		#region public Guid AuthorizationObjectTypeID
        /// <summary>
		/// Gets the ID of the authorization object type.
		/// </summary>
		public Guid AuthorizationObjectTypeID
		{
			get { return m_IDAuthorizationObjectType; }
			// This internal setter does not call SetChanged, so a value written here is not
			// flagged as modified.
			internal set { m_IDAuthorizationObjectType = value; }
        }
        #endregion
		#region public AuthorizationObjectType AuthorizationObjectType { get; set; }
		public AuthorizationObjectType AuthorizationObjectType
		{
			get 
			{
				OnAccess();
				// An empty type id throws EmptyMemberPropertyException instead of returning null.
				if (m_IDAuthorizationObjectType != Guid.Empty) 
				{
					// The root cache is tried first. On a miss, a one-element collection is loaded
					// by id and indexed, so a missing row follows the root's
					// IndexerThrowsException rule.
					ITreeBase treeBase = this.Root().Cache.GetObject(m_IDAuthorizationObjectType);
					if (treeBase is AuthorizationObjectType) 
					{
						return (AuthorizationObjectType) treeBase;
					}
					else 
					{
						AuthorizationObjectTypes AuthorizationObjectTypes = this.Root().Factory.CreateAuthorizationObjectTypes(null, IsReadOnly);
						AuthorizationObjectTypes.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDAuthorizationObjectType.ToString().ToUpper() + "'");
						return AuthorizationObjectTypes[m_IDAuthorizationObjectType];
					}
				}

				throw new EmptyMemberPropertyException(ObjectType(), this.Identification(), "AuthorizationObjectType");
			}
			set 
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess(); 
			
				if (CanChange(true)) 
                {
					// check if object-references are identical
					if (value != null)
					{
						// Objects from different roots are rejected so that the stored id always
						// refers to the same repository.
						if (this.Root() == value.Root())
						{
							m_IDAuthorizationObjectType = value.Identification();
						} 
						else 
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					} 
					else 
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("AuthorizationObjectType");
					}

            		// mark as changed
					SetChanged();
				}
			}
		}
		#endregion
		#region public string Name { get; }
		/// <summary>
		/// Gets the value of member Name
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
				if (this.Root().AllowSetterToRefreshMember) OnAccess(); 

				if (CanChange(true))
				{
					m_Name = value; 
					SetChanged();
				}
			}
		}
		#endregion
		#region public string Description { get; }
		/// <summary>
		/// Gets the value of member Description
		/// </summary>
		public string Description
		{
			get
			{
				OnAccess();
				if (null != m_Description) 
				{
					return m_Description;
				}
				else 
				{
					return null;
				}
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess(); 

				if (CanChange(true))
				{
					m_Description = value; 
					SetChanged();
				}
			}
		}
		#endregion
		#region public string Identity { get; }
		/// <summary>
		/// Gets the value of member identity
		/// </summary>
		public string Identity
		{
			get
			{
				OnAccess();
				return m_Identity;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess(); 

				if (CanChange(true))
				{
					m_Identity = value; 
					SetChanged();
				}
			}
		}
		#endregion
		#region public bool Active { get; }
		/// <summary>
		/// Gets the value of member Active
		/// </summary>
		public bool Active
		{
			get
			{
				OnAccess();
				return m_Active;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess(); 

				if (CanChange(true))
				{
					m_Active = value; 
					SetChanged();
				}
			}
		}
		#endregion
		#region public bool AddedByLogon { get; }
		/// <summary>
		/// Gets the value of member AddedByLogon
		/// </summary>
		public bool AddedByLogon
		{
			get
			{
				OnAccess();
				return m_AddedByLogon;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess(); 

				if (CanChange(true))
				{
					m_AddedByLogon = value; 
					SetChanged();
				}
			}
		}
		#endregion
		#endregion
		#region Related object types

		#region public AuthorizationObjectRepositoryRoles AuthorizationObjectRepositoryRoles()
		/// <summary>
		/// Gets a new instance of AuthorizationObjectRepositoryRole based on the current object 
		/// </summary>
		/// <returns>AuthorizationObjectRepositoryRole collection</returns>
		public AuthorizationObjectRepositoryRoles AuthorizationObjectRepositoryRoles()
		{
		    AuthorizationObjectRepositoryRoles AuthorizationObjectRepositoryRoles = null;
			// An object without an id gets null, and no collection is built.
			if (Identification() != Guid.Empty) 
			{
				System.Text.StringBuilder objectCondition = new System.Text.StringBuilder();
				objectCondition.Append(WC_PREFIX);
				objectCondition.Append("IDAuthorizationObject");
				objectCondition.Append("='");
				objectCondition.Append(Identification().ToString().ToUpper());
				objectCondition.Append("'");

				AuthorizationObjectRepositoryRoles = this.Root().Factory.CreateAuthorizationObjectRepositoryRoles(this, IsReadOnly);
				if (AuthorizationObjectRepositoryRoles != null) 
                {
					AuthorizationObjectRepositoryRoles.Init(objectCondition.ToString());
				}
			}

			return AuthorizationObjectRepositoryRoles;
		}
		#endregion
		#region public ProjectRoleAuthorizationObjects ProjectRoleAuthorizationObjects(Project objProject)
		public ProjectRoleAuthorizationObjects ProjectRoleAuthorizationObjects(Project objProject)
		{
			ProjectRoleAuthorizationObjects objPRoleAuthorizationObjects = null;
			// Returns null when the project is null or this object has no id. Otherwise roles are
			// limited to those linked to the project in cCombModelRole.
			if (objProject != null && Identification() != Guid.Empty) 
			{
				string condition = WC_PREFIX + "IDAuthorizationObject='" + Identification().ToString().ToUpper() + "' AND " +
				                   "(" + WC_PREFIX + "IDRole" + 
					                   " in (select IDCombModelRole" + 
						                   " from cCombModelRole #NOLOCKHINT#" + 
						                   " where IDCombModel='" + objProject.ID.ToString().ToUpper() + "'))";

				objPRoleAuthorizationObjects = this.Root().Factory.CreateProjectRoleAuthorizationObjects(this, IsReadOnly);
				if (objPRoleAuthorizationObjects != null) 
				{
					objPRoleAuthorizationObjects.Init(condition);
				}
			}

			return objPRoleAuthorizationObjects;
		}
		#endregion
		#region public AleaRoleAuthorizationObjects AleaRoleAuthorizationObjects(Alea objAlea)
		public AleaRoleAuthorizationObjects AleaRoleAuthorizationObjects(Alea objAlea)
		{
			AleaRoleAuthorizationObjects objDSRoleAuthorizationObjects = null;
			// Aleas, reportings and models use the same cCombModelRole filter keyed by
			// IDCombModel, so only the object's ID is substituted here.
			if (objAlea != null && Identification() != Guid.Empty) 
			{
				string condition = WC_PREFIX + "IDAuthorizationObject='" + Identification().ToString().ToUpper() + "' AND " +
				                   "(" + WC_PREFIX + "IDRole" + 
					                   " in (select IDCombModelRole" + 
						                   " from cCombModelRole #NOLOCKHINT#" + 
						                   " where IDCombModel='" + objAlea.ID.ToString().ToUpper() + "'))";

				objDSRoleAuthorizationObjects = this.Root().Factory.CreateAleaRoleAuthorizationObjects(this, IsReadOnly);
				if (objDSRoleAuthorizationObjects != null) 
				{
					objDSRoleAuthorizationObjects.Init(condition);
				}
			}

			return objDSRoleAuthorizationObjects;
		}
		#endregion
		#region public ReportingRoleAuthorizationObjects ReportingRoleAuthorizationObjects(Reporting objReporting)
		public ReportingRoleAuthorizationObjects ReportingRoleAuthorizationObjects(Reporting objReporting)
		{
			ReportingRoleAuthorizationObjects objCRoleAuthorizationObjects = null;
			if (objReporting != null && Identification() != Guid.Empty) 
			{
				string condition = WC_PREFIX + "IDAuthorizationObject='" + Identification().ToString().ToUpper() + "' AND " +
								"(" + WC_PREFIX + "IDRole" + 
								" in (select IDCombModelRole" + 
								" from cCombModelRole #NOLOCKHINT#" + 
								" where IDCombModel='" + objReporting.ID.ToString().ToUpper() + "'))";

				objCRoleAuthorizationObjects = this.Root().Factory.CreateReportingRoleAuthorizationObjects(this, IsReadOnly);
				if (objCRoleAuthorizationObjects != null) 
				{
					objCRoleAuthorizationObjects.Init(condition);
				}
			}
			
			return objCRoleAuthorizationObjects;
		}
		#endregion
        #region public ModelRoleAuthorizationObjects ModelRoleAuthorizationObjects(Model objModel)
        public ModelRoleAuthorizationObjects ModelRoleAuthorizationObjects(Model objModel)
        {
            ModelRoleAuthorizationObjects objCRoleAuthorizationObjects = null;
            if (objModel != null && Identification() != Guid.Empty)
            {
                string condition = WC_PREFIX + "IDAuthorizationObject='" + Identification().ToString().ToUpper() + "' AND " +
                                "(" + WC_PREFIX + "IDRole" +
                                " in (select IDCombModelRole" +
                                " from cCombModelRole #NOLOCKHINT#" +
                                " where IDCombModel='" + objModel.ID.ToString().ToUpper() + "'))";

                objCRoleAuthorizationObjects = this.Root().Factory.CreateModelRoleAuthorizationObjects(this, IsReadOnly);
                if (objCRoleAuthorizationObjects != null)
                {
                    objCRoleAuthorizationObjects.Init(condition);
                }
            }

            return objCRoleAuthorizationObjects;
        }
        #endregion

        public AuthorizationObjects GetEffectiveAuthorizationGroups()
        {
            string authGrpsRestrictClause = string.Empty;
            // The result is read-only, and its parent is this object rather than a collection.
            AuthorizationObjects authObjectGroups = this.Root().Factory.CreateAuthorizationObjects(this, /*readOnly*/ true);
            System.Data.DataTable authGroupsDT = this.Root().Data.GetAuthorizationGroups(this.Identification().ToString().ToUpper());            
            try
            {
                System.Text.StringBuilder restrictClauseBldr = new System.Text.StringBuilder();
                // One OR-ed ID clause is built per returned group row. For example, two rows give
                // "…ID='A' or …ID='B'".
                foreach (System.Data.DataRow aRow in authGroupsDT.Rows)
                {
                    string aClause = DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + aRow[MEMBER_ID].ToString().ToUpper() + "'";
                    if (restrictClauseBldr.Length > 0)
                    {
                        restrictClauseBldr.Append(" or ");
                    }
                    restrictClauseBldr.Append(aClause);
                }
                authGrpsRestrictClause = restrictClauseBldr.ToString();
            }
            finally
            {
                // The table is disposed even if building the clause throws.
                if (authGroupsDT != null)
                    authGroupsDT.Dispose();
            }

            // With no groups, "0=1" is used so that Init gets a condition that matches nothing. An
            // empty condition is rejected.
            if (authGrpsRestrictClause.Length <= 0)
            {
                //empty condition is not accepted here
                authGrpsRestrictClause = "0=1";
            }
            authObjectGroups.Init(authGrpsRestrictClause);
            return authObjectGroups;
        }
        
        #region internal Guid IDAuthorizationObjectType { get; }
        internal Guid IDAuthorizationObjectType
        {
            get { return m_IDAuthorizationObjectType; }
        }
        #endregion

        #region static Guid BasicUserType / BasicGroupType
        private static readonly Guid BasicUserType = new Guid("CBDF3849-24F6-4162-A1CF-40820E174BFA");
        private static readonly Guid BasicGroupType = new Guid("57E2F1AA-9E96-46B4-9E11-C437711F1A98");
        #endregion
        
        #region public AuthorizationObjectGroupEnum AuthorizationObjectGroup
        public enum AuthorizationObjectGroupEnum
        {
            Unknown,
            User,
            Group
        }

        public AuthorizationObjectGroupEnum AuthorizationObjectGroup
        {
            get
            {
                // The two basic types are checked before the SSO providers. Each provider is then
                // matched on its user type and group type.
                if (this.m_IDAuthorizationObjectType == BasicUserType) return AuthorizationObjectGroupEnum.User;
                if (this.m_IDAuthorizationObjectType == BasicGroupType) return AuthorizationObjectGroupEnum.Group;

                Dorveren.BI.Repository.Sso.ISsoProviderInformations providers = this.Root().SsoManagement.Providers;

                foreach (Dorveren.BI.Repository.Sso.ISsoProviderInformation provider in providers)
                {
                    if (this.m_IDAuthorizationObjectType == provider.ProviderUserType) return AuthorizationObjectGroupEnum.User;
                    if (this.m_IDAuthorizationObjectType == provider.ProviderGroupType) return AuthorizationObjectGroupEnum.Group;
                }

                // A type Guid that is neither basic nor known to any provider is reported as
                // Unknown.
                return AuthorizationObjectGroupEnum.Unknown;
            }
        }
        #endregion

        #endregion
        #endregion
        #endregion
        #endregion
    }
}
