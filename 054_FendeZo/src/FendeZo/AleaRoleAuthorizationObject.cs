/*
 * Represents one row that links a role to an authorization object, storing the two foreign keys as
 * GUIDs alongside its own ID. RefreshMember loads the fields from a DataRow, and UpdateMember
 * copies them into a row array; both are keyed by the MEMBER_* column names. The AleaRole and
 * AuthorizationObject getters resolve each key by building a single-row collection filtered on
 * that ID. The setters store only the target's GUID, after confirming that it shares this object's
 * Root. History and both reference properties rethrow any failure as COMTreeException.
 */
using System;
using AlnoLix.Tools;
using System.Runtime.InteropServices;
using System.ComponentModel;


namespace FendeZo
{

	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual),
	Description("Map of application/model and authorization object"),
    Guid("f4a74dce-2a18-45b1-bfb6-c8c8b86f5f55")]
	public class AleaRoleAuthorizationObject : DataObjectBase
	{


		#region Class fields
		/// <summary>
		/// Shared by ObjectType and the static ObjectName, so callers can get the type name without
		/// an instance.
		/// </summary>
		internal const string	OBJECT_TYPE = "ModelRoleAuthorizationObject";
		internal const bool		OBJECTGROUP_SSO = false;	//SSO means the object can be mapped and synchornized with LDAP object
		/// <summary>
		/// Column names used for reading, writing and filtering rows; they must match the
		/// underlying table.
		/// </summary>
		internal const string	MEMBER_ID	= "ID";
		internal const string	MEMBER_IDROLE	= "IDRole";
		internal const string	MEMBER_IDAUTHORIZATIONOBJECT	= "IDAuthorizationObject";
		
	
		private Guid	m_ID;
		private Guid	m_IDRole;	//REFERENCES t_admn_project_role_permissions(ID)
		private Guid	m_IDAuthorizationObject;	//REFERENCES t_admn_authorization_object(ID)
		

		#endregion Class fields


		#region Constructors

		/// <summary>
		/// The two references begin empty, and the getters refuse to resolve an empty key.
		/// </summary>
		internal protected AleaRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
			{
				m_IDRole	= Guid.Empty;
				m_IDAuthorizationObject	= Guid.Empty;
				
			}

		#endregion Constructors


		#region Properties
		[ComVisible(false)]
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

		#endregion Properties


		#region Methods

		[ComVisible(false)]
		public override string IdentificationName()
		{
			return string.Empty;
		}

		[ComVisible(false)]
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		
		[ComVisible(false)]
		public static string ObjectName() 
		{ 
			return OBJECT_TYPE; 
		}
	
		protected override void RefreshCollections()
		{
			if (ID != Guid.Empty.ToString())
			{
			}
		}
	
		protected override bool MakeNameUnique()
		{
			return false;
		}
	
		/// <summary>
		/// The base state is cleared before the two references; the row's own ID stays as it was.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDRole	= Guid.Empty;
			m_IDAuthorizationObject	= Guid.Empty;
			
		}
		
		/// <summary>
		/// Every column is read through ToString and DWConvertion.ToGuid, so a row lacking one of
		/// these columns cannot be loaded.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID	= DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRole	= DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			m_IDAuthorizationObject	= DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			
		}		
	
		/// <summary>
		/// Loads lazy properties first so the copy is complete. Indexes come from
		/// dt.Columns.IndexOf, which returns -1 for a missing name, so dt needs all three columns
		/// or the write throws.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			if (!LazyLoaded())
				{
					LoadLazyProperties(true);
				}
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
		}
	
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
				{
				}
		}
	
		/// <summary>
		/// Update runs only for a valid object that is checked out or new; false comes back only
		/// when that Update fails, and every skipped case returns true.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
				{
					if (IsCheckedout || IsNew)	//notice that IsDirty return True if object HAS child object(s)
						{
							if (!Update(throwException)) return false;
						}
				}
			return true;
		}


		#endregion Methods


		#region Public Properties
		[ComVisible(true), DispId(50000), Description("read-only ID of the data object")]
		public string ID 
		{
			get
			{ 
				return m_ID.ToString();
			}	
		}
		
		[ComVisible(true), DispId(50001), Description("Returns the parent object.")]
		public AleaRoleAuthorizationObjects	Parent
		{
			get
			{
				// OnAccess is called before the parent is returned; the cast fails if the stored
				// parent is a different collection type.
				OnAccess();
				return (AleaRoleAuthorizationObjects)m_Parent;
			}
		}

		[ComVisible(true), DispId(50002), Description("return the AleaRoleAuthorizationObjectHistories collection")]
		public AleaRoleAuthorizationObjectHistories History
		{ 
			get
			{
				try
				{
					// Each read creates and initialises a new history collection for this object.
					AleaRoleAuthorizationObjectHistories h = new AleaRoleAuthorizationObjectHistories(Root);
					h.Init(this);
					return h;
				}
				catch(Exception Ex)
				{
					throw new COMTreeException(Ex);
				}
			}

		}
	

		[ComVisible(true),DispId(110), Description("Referenced ID of the project or model role")]
		public AleaRole AleaRole
		{
			get	
			{
				try
				{
					// Example: key 9c4e…7a becomes WC_PREFIX + "ID='9C4E…7A'" after ToUpper. The
					// factory builds the collection with a null parent and this object's read-only
					// flag, and ItemByGuid returns the matching role.
					if (m_IDRole != Guid.Empty)
					{
						FendeZo.AleaRoles l = Root.Factory.CreateAleaRoles(null, IsReadOnly);
						l.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDRole.ToString().ToUpper() + "'");
						return l.ItemByGuid(m_IDRole);
					}
					// Thrown only for an empty key, then wrapped by the catch, so callers always
					// receive COMTreeException.
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AleaRole");
				}
				catch(Exception Ex)
				{
					throw new COMTreeException(Ex);
				}
			}
			set
			{
				try
				{
					// If CanChange(true) returns false, the assignment is silently ignored and the
					// object is not marked changed.
					if (CanChange(true))
					{
						if (value != null)
						{
							// Rejects an object from another Root, reporting both CosID values.
							if (Root == value.Root)
							{
								m_IDRole = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
									 ObjectType(), Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("AleaRole");
						}
						// SetChanged follows a successful store; null or foreign-root values throw
						// before reaching it.
						SetChanged();
					}
				}
				catch(Exception Ex)
				{
					throw new COMTreeException(Ex);
				}
			}
		}
		[ComVisible(true), DispId(120), Description("Referenced ID of the authorization object")]
		public AuthorizationObject AuthorizationObject
		{
			get	
			{
				try
				{
					// Same lookup as AleaRole: an empty key throws, otherwise a one-row collection
					// filtered on the uppercased ID is searched by GUID.
					if (m_IDAuthorizationObject != Guid.Empty)
					{
						AuthorizationObjects l = Root.Factory.CreateAuthorizationObjects(null, IsReadOnly);
						l.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return l.ItemByGuid(m_IDAuthorizationObject);
					}
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
				}
				catch(Exception Ex)
				{
					throw new COMTreeException(Ex);
				}
			}
			set
			{
				try
				{
					// Mirrors the AleaRole setter: change permission, then null check, then same
					// Root, then store the key and mark the object changed.
					if (CanChange(true))
					{
						if (value != null)
						{
							if (Root == value.Root)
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
				catch(Exception Ex)
				{
					throw new COMTreeException(Ex);
				}
			}
		}


		#endregion Public Properties

	}

}
