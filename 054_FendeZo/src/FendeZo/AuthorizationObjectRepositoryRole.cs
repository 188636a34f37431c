/*
 * Maps one authorization object to one repository role, held as three Guid fields that move
 * between a database row and this object. RefreshMember fills the fields from a DataRow,
 * UpdateMember writes them back into a row array by column name, and UpdateWithChildCollections
 * decides whether Update runs at all. The two reference properties store only Guids. Their getters
 * query a fresh collection by ID on every read, and their setters accept only objects that belong
 * to the same Root. Public members wrap failures in COMTreeException for COM callers.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

using AlnoLix.Tools;

namespace FendeZo
{
    [ComVisible(true),
        ClassInterface(ClassInterfaceType.AutoDual),
        Guid("0dd42dbb-1234-4848-9e8e-2dc1e3709a13"),
        Description("Map of authorization object to repository role")]
    public class AuthorizationObjectRepositoryRole : DataObjectBase
    {
        /// <summary>
        /// These names are also the column keys used in RefreshMember and UpdateMember, so renaming
        /// one changes both the read path and the write path.
        /// </summary>
        internal const String OBJECT_TYPE = "AuthorizationObjectRepositoryRole";
		internal const bool OBJECTGROUP_SSO = false;
		internal const String MEMBER_ID = "ID";
		internal const String MEMBER_IDREPOSITORYROLE = "IDRepositoryRole";
		internal const String MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		
		private System.Guid m_ID;
		/// <summary>
		/// Guid.Empty in either reference field means no reference is set, and the matching getter
		/// then throws EmptyMemberPropertyException.
		/// </summary>
		private System.Guid m_IDRepositoryRole;
		private System.Guid m_IDAuthorizationObject;
		

		#region "ctor and destroy"
		protected internal AuthorizationObjectRepositoryRole(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		#endregion
	
		#region "Abstract Property Overrides"
		
		[ComVisibleAttribute(false)]
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Internal counterpart of the public Identification(); it writes m_ID directly without any
		/// change tracking.
		/// </summary>
		internal override void Identification(Guid ID)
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
		/// A mapping has no name of its own, so it reports an empty name and MakeNameUnique returns
		/// false.
		/// </summary>
		[ComVisibleAttribute(false)]
		public override string IdentificationName()
		{
			return string.Empty;
		}
		#endregion "Abstract Property Overrides"
		
		#region "Public Methods"
		[ComVisibleAttribute(false)]
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		[ComVisibleAttribute(false)]
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		#endregion "Public Methods"
		
		#region "Abstract Method Overrrides"
		protected override void RefreshCollections()
		{
			if (ID == System.Guid.Empty.ToString())
			{
			}
		}
		
		protected override bool MakeNameUnique()
		{
			return false;
		}
	
		/// <summary>
		/// After the base reset, this override clears only the two references and does not touch
		/// m_ID.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			
			m_IDRepositoryRole = System.Guid.Empty;
			m_IDAuthorizationObject = System.Guid.Empty;
		}

        internal override void RefreshMember(DataRow dr)
        {
            // Each cell is converted with ToString first, so DWConvertion.ToGuid always receives
            // the value as text.
            m_ID = DWConvertion.ToGuid(dr[AuthorizationObjectRepositoryRole.MEMBER_ID].ToString());
			m_IDRepositoryRole = DWConvertion.ToGuid(dr[AuthorizationObjectRepositoryRole.MEMBER_IDREPOSITORYROLE].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[AuthorizationObjectRepositoryRole.MEMBER_IDAUTHORIZATIONOBJECT].ToString());
        }

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			if (!LazyLoaded()) LoadLazyProperties(true);
			// arr is indexed by each column's position in dt, so dt must contain all three
			// columns; a missing column gives IndexOf -1 and the assignment throws
			// IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(AuthorizationObjectRepositoryRole.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(AuthorizationObjectRepositoryRole.MEMBER_IDREPOSITORYROLE)] = m_IDRepositoryRole;
			arr[dt.Columns.IndexOf(AuthorizationObjectRepositoryRole.MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}

        // respect checkout and newness; only update if these criteria are fulfilled.
        // situations when the object was new or deleted and then really saved to the db
        // are handled there!
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Example: a valid object that is neither new nor checked out skips Update and still
            // returns true. False comes back only when Update itself reports failure.
            if (IsValid &&
              (IsCheckedout || IsNew))
            {
                if (!Update(throwException))
                    return false;
             
            }
            return true;
        }

		#endregion "Abstract Method Overrrides"

		#region "Public Properties"
		[ComVisible(true)]
		[DispId(50000)]
        [Description("read-only ID of the data object")]
		public string ID
		{
			// Guid.ToString gives the lowercase hyphenated form, while the reference lookups below
			// build their filters from uppercase strings.
			get { return m_ID.ToString(); }
		}


		[ComVisible(true)]
		[DispId(50001)]
		[Description("Returns the parent object.")]
		public AuthorizationObjectRepositoryRoles Parent
		{
			get
			{
				OnAccess();
				// A null m_Parent yields null; a parent of another collection type makes the cast
				// throw InvalidCastException.
				return (AuthorizationObjectRepositoryRoles)m_Parent;
			}
		}

		[ComVisible(true)]
		[DispId(50002)]
		[Description("return the AuthorizationObjectRepositoryRoleHistories collection")]
		public AuthorizationObjectRepositoryRoleHistories History
		{
			get
			{
				try
				{
					// A new history collection is created and initialised for this object on every
					// read of the property.
					AuthorizationObjectRepositoryRoleHistories phs = new AuthorizationObjectRepositoryRoleHistories(this.Root);
					phs.Init(this);
					return phs;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		[ComVisible(true)]
        [DispId(110)]
        [Description("Referenced ID of the repository role")]
		public RepositoryRole RepositoryRole
		{
			get
			{
				try
				{
				      if(m_IDRepositoryRole != Guid.Empty)
				      {
				   	    RepositoryRoles refValues;
				      	refValues = this.Root.Factory.CreateRepositoryRoles(null, this.IsReadOnly);
				   	    // The filter is WC_PREFIX followed by ID='<GUID in uppercase>', so the new
				   	    // collection is limited to rows with that ID. ItemByGuid then picks the
				   	    // role or throws if it is absent, and that exception is wrapped again
				   	    // here.
				   	    refValues.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDRepositoryRole.ToString().ToUpper() + "'");
				      	return refValues.ItemByGuid(m_IDRepositoryRole);
				      }
				      else
				      {
				   	    // Guid.Empty means the role was never set or was cleared; the exception
				   	    // reaches the caller wrapped in COMTreeException.
				   	    throw new EmptyMemberPropertyException(this.ObjectType(),	this.Identification(), "RepositoryRole");				      
				      }
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				try
				{
					// When CanChange returns false, the assignment is skipped without an exception
					// and no change is recorded.
					if (CanChange(true))
					{
						if (value != null)
						{
							// Both ends of the mapping must share one Root; a role from another
							// Root is rejected, and the exception carries both CosID values.
							if (this.Root == value.Root)
							{
					   			m_IDRepositoryRole = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
									ObjectType(), Root.CosID, value.Root.CosID);						
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("RepositoryRole");
						}
						// This line is reached only after a successful assignment, because both
						// failure branches throw first.
						SetChanged();
					}
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[ComVisible(true)]
        [DispId(120)]
        [Description("Referenced ID of the authorization object")]
		public AuthorizationObject AuthorizationObject
		{
			get
			{
				try
				{
				      // Same lookup as the RepositoryRole getter, made against an
				      // AuthorizationObjects collection instead.
				      if(m_IDAuthorizationObject != Guid.Empty)
				      {
				   	    AuthorizationObjects refValues;
				      	refValues = this.Root.Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
				   	    refValues.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
				      	return refValues.ItemByGuid(m_IDAuthorizationObject);
				      }
				      else
				      {
				   	    throw new EmptyMemberPropertyException(this.ObjectType(),	this.Identification(), "AuthorizationObject");				      
				      }
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				try
				{
					// Follows the same rules as the RepositoryRole setter: CanChange gate,
					// non-null value, same Root, then SetChanged.
					if (CanChange(true))
					{
						if (value != null)
						{
							if (this.Root == value.Root)
							{
					   			m_IDAuthorizationObject = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
									ObjectType(), Root.CosID, value.Root.CosID);						
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("AuthorizationObject");
						}
						SetChanged();
					}
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion "Public Properties"		
		}
}
