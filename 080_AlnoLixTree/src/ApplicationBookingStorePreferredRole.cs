using System;
using System.Collections.Specialized;
using System.Data;
using System.Runtime.CompilerServices;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Links a project or model, an authorization object and a role. The setters only store IDs
    /// taken from objects in the same Root.
    /// </summary>
    public class ApplicationBookingStorePreferredRole : DataObjectBase
    {
		// ObjectTypeName of the object with preceding '&' if in SOO
		internal const string CLASSNAME = "ApplicationBookingStorePreferredRole";
		/// <summary>
		/// The stored object type differs from CLASSNAME, and this type string is what history
		/// lookups and error messages use.
		/// </summary>
		internal const string OBJECT_TYPE = "PreferredModelRoleAuthorizationObject";

		// Determines if the class' object is located in the SSO
		internal const bool OBJECTGROUP_SSO = false;

		// Constants that are used by the DataObject and its children
		// MemberNames in the Derived Classes are derived from MEMBERLIST
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_IDROLE = "IDRole";

		// declare private attributes
		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDRole;

		// public property
		public static string Property_ID
		{
			get
			{
				return ApplicationBookingStorePreferredRole.MEMBER_ID;
			} 
		}

		// public property
		public static string Property_IDProjectOrModel
		{
			get
			{
				return ApplicationBookingStorePreferredRole.MEMBER_IDPROJECTORMODEL;
			} 
		}

		// public property
		public static string Property_IDAuthorizationObject
		{
			get
			{
				return ApplicationBookingStorePreferredRole.MEMBER_IDAUTHORIZATIONOBJECT;
			} 
		}

		// public property
		public static string Property_IDRole
		{
			get
			{
				return ApplicationBookingStorePreferredRole.MEMBER_IDROLE;
			} 
		}
		
		// functions
		internal override StringCollection DataMembers()
		{
			// The member names listed here must match the column names used by RefreshMember and
			// UpdateMember.
			return new StringCollection() { MEMBER_ID, MEMBER_IDPROJECTORMODEL, MEMBER_IDAUTHORIZATIONOBJECT, MEMBER_IDROLE};
		}

		//Creates a object instance and initialzes the Root
        protected internal ApplicationBookingStorePreferredRole(DataCollectionBase Parent, bool ReadOnly) : 
            base(Parent, ReadOnly){}

		//return object ID
		public override Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return ApplicationBookingStorePreferredRole.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return ApplicationBookingStorePreferredRole.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		public override string IdentificationName()
		{
									// This object has no name, so name-based handling sees an
									// empty string.
									return String.Empty;
		}

		public override String ObjectType()
		{
			return ApplicationBookingStorePreferredRole.OBJECT_TYPE;
		}

		public static String ObjectName()
		{
			return ApplicationBookingStorePreferredRole.OBJECT_TYPE;
		}

        protected override void RefreshCollections()
		{
		}

		/// <summary>
		/// Returns false, so names are never made unique for this type.
		/// </summary>
		protected override bool MakeNameUnique()
		{ 
			return false;
		}

		// clear all properties
		protected internal override void Clear()
		{
			// Clear base class properties
			base.Clear();

			// Clear own properties
			m_IDProjectOrModel = Guid.Empty;
			m_IDAuthorizationObject = Guid.Empty;
			m_IDRole = Guid.Empty;
		}

		/// <summary>
		/// Returns TRUE if the object type supports lazy loading of properties
		/// </summary>
		/// <returns></returns>
		internal override bool SupportLazyLoading()
		{ 
			return false;
		}

		internal override void RefreshMember(DataRow dr)
		{			
			// Every column is read through ToString, so the result for a DBNull value depends on
			// DWConvertion.ToGuid.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Columns are located by name, so the order of columns in the table does not matter,
			// but each column must exist.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = this.m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = this.m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = this.m_IDRole;
		}

        protected override void UpdateMemberFinished()
        {
        }

		// load lazy properties for the object. Called from Lazy property
		//The data object is provided by dr.
		// Lazy properties are set to loaded while not read from DB. 
		//Thus, DB will be accessed at read of any lazy property.
		// Only non lazy loading properties are loaded prior the call of LoadLazy.
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		}
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		//if it is Check out force an update without checking again !!! causes problems!!
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object, or one that is neither checked out nor new, counts as success
			// without writing anything.
			if(this.IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if (!this.Update(throwException))
						return false;
		  		}
			}
		    return true;
		}	

		/// <summary>
		/// get property for ID
		/// </summary>
		public Guid ID
		{ 
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// get property for Parent
		/// </summary>
		public ApplicationBookingStorePreferredRoles Parent
		{ 
			get
			{
				OnAccess();
				return (ApplicationBookingStorePreferredRoles) m_Parent;
            }
        }

        public ApplicationBookingStorePreferredRoleHistories History
        {
            get
            {
                // Every read of History asks the factory again instead of returning a cached
                // collection.
                return Root().Factory.CreateApplicationBookingStorePreferredRoleHistories(Root(), this);
            }
        }

		/// <summary>
		/// get property for ApplicationBookingStoreID
		/// </summary>
		public Guid ApplicationBookingStoreID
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

        //Reference type with default loading of disabled ReadOnly     
		/// <summary>
		/// public reference get property for ApplicationBookingStore
		/// </summary><value>The new value for ApplicationBookingStore</value>
		public ApplicationBookingStore ApplicationBookingStore
		{ 
			get
			{
				// An empty ID throws EmptyMemberPropertyException instead of returning null.
				if (m_IDProjectOrModel != Guid.Empty)
				{
					// Check Cache first
					ITreeBase obj = Root().Cache.GetObject(m_IDProjectOrModel);
					if (obj is ApplicationBookingStore)
						return (ApplicationBookingStore) obj;
                    // On a cache miss, loads a one-item collection filtered by the upper-case ID
                    // and takes the entry with that key.
                    ApplicationBookingStores coll = Root().Factory.CreateApplicationBookingStores(null, IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
					return coll[m_IDProjectOrModel];
				}
				else
					throw (new EmptyMemberPropertyException(ObjectType(), Identification(), "ApplicationBookingStore"));
			}
			set
			{
				// The setter refreshes the object first only when Root allows it.
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				// When CanChange is false the value is ignored and the object is not marked
				// changed.
				if (CanChange(true))
				{
					if (value != null)
					{
						// The referenced object must belong to the same Root; otherwise the CosIDs
						// of both roots are reported in the exception.
						if(Root() == value.Root())
						{
							m_IDProjectOrModel = value.Identification();
						}
						else
							throw new InconsistentMemberPropertyException (InconsistentMemberPropertyException.Property.Root, ObjectType (), Root().CosID, value.Root().CosID);
					}
					else
						throw (new DWCoreEmptyArgumentException("ApplicationBookingStore"));
			
					// setting the member variable
					SetChanged();
				}
			}
		}

		/// <summary>
		/// get property for AuthorizationObjectID
		/// </summary>
		public Guid AuthorizationObjectID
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

        //Reference type with default loading of disabled ReadOnly     
		/// <summary>
		/// public reference get property for AuthorizationObject
		/// </summary><value>The new value for AuthorizationObject</value>
		public AuthorizationObject AuthorizationObject
		{ 
			get
			{
				// An empty ID throws EmptyMemberPropertyException instead of returning null.
				if (m_IDAuthorizationObject != Guid.Empty)
				{
					// Check Cache first
					ITreeBase obj = Root().Cache.GetObject(m_IDAuthorizationObject);
					if (obj is AuthorizationObject)
						return (AuthorizationObject) obj;
                    // On a cache miss, loads a one-item collection filtered by the upper-case ID.
                    AuthorizationObjects coll = Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
					return coll[m_IDAuthorizationObject];
				}
				else
					throw (new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject"));
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						// The referenced object must belong to the same Root; otherwise the CosIDs
						// of both roots are reported in the exception.
						if(Root() == value.Root())
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
							throw new InconsistentMemberPropertyException (InconsistentMemberPropertyException.Property.Root, ObjectType (), Root().CosID, value.Root().CosID);
					}
					else
						throw (new DWCoreEmptyArgumentException("AuthorizationObject"));
			
					// setting the member variable
					SetChanged();
				}
			}
		}

		/// <summary>
		/// get property for RoleID
		/// </summary>
		public Guid ApplicationBookingStoreRoleID
		{ 
			get
			{
				return m_IDRole;
			}
			internal set
			{
				m_IDRole = value;	
			}
		}

        //Reference type with default loading of disabled ReadOnly     
		/// <summary>
		/// public reference get property for ApplicationBookingStoreRole
		/// </summary><value>The new value for ApplicationBookingStoreRole</value>
		public ApplicationBookingStoreRole ApplicationBookingStoreRole
		{ 
			get
			{
				// An empty ID throws EmptyMemberPropertyException instead of returning null.
				if (m_IDRole != Guid.Empty)
				{
					// Check Cache first
					ITreeBase obj = Root().Cache.GetObject(m_IDRole);
					if (obj is ApplicationBookingStoreRole)
						return (ApplicationBookingStoreRole) obj;
                    // On a cache miss, loads a one-item collection filtered by the upper-case ID.
                    ApplicationBookingStoreRoles coll = Root().Factory.CreateApplicationBookingStoreRoles(null, IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
					return coll[m_IDRole];
				}
				else
					throw (new EmptyMemberPropertyException(ObjectType(), Identification(), "ApplicationBookingStoreRole"));
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						// The referenced object must belong to the same Root; otherwise the CosIDs
						// of both roots are reported in the exception.
						if(Root() == value.Root())
						{
							m_IDRole = value.Identification();
						}
						else
							throw new InconsistentMemberPropertyException (InconsistentMemberPropertyException.Property.Root, ObjectType (), Root().CosID, value.Root().CosID);
					}
					else
						throw (new DWCoreEmptyArgumentException("ApplicationBookingStoreRole"));
			
					// setting the member variable
					SetChanged();
				}
			}
		}

	}
}
