/*
 * Represents one row that links a role permission to a registered application, stored as two GUID
 * foreign keys beside the row's own ID. RefreshMember fills the fields from a DataRow, and
 * UpdateMember writes them back into a row array; both use the MEMBER_* column names. The
 * AleaRolePermission and RegisterredApplication properties turn each stored key into a live object
 * by loading a single-row collection filtered on that ID. Their setters keep only the assigned
 * object's GUID, after checking that it belongs to the same Root. History and both reference
 * properties wrap any failure in COMTreeException.
 */
using System;
using AlnoLix.Tools;
using System.Runtime.InteropServices;
using System.ComponentModel;


namespace FendeZo
{

	[Guid("5a1e59bf-8b48-4386-a016-0578da593364"), ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual),
	Description("Map of project or model role permission to registerred application")]
	public class AleaRegisterredRolePermission : DataObjectBase
	{


		#region Class fields
		/// <summary>
		/// Returned by both ObjectType and the static ObjectName, so the type name can be read
		/// without an instance.
		/// </summary>
		internal const string	OBJECT_TYPE = "RegisterredModelRolePermission";
		internal const bool		OBJECTGROUP_SSO = false;	//SSO means the object can be mapped and synchornized with LDAP object
		/// <summary>
		/// Column names shared by RefreshMember, UpdateMember and the ID filters built in the
		/// reference getters; the data table must use exactly these names.
		/// </summary>
		internal const string	MEMBER_ID	= "ID";
		internal const string	MEMBER_IDROLEPERM	= "IDRolePerm";
		internal const string	MEMBER_IDREGISTERREDAPPLICATION	= "IDRegisterredApplication";
		
		
		private Guid	m_ID;
		private Guid	m_IDRolePerm;	//REFERENCES t_admn_project_role_permissions(ID)
		private Guid	m_IDRegisterredApplication;	//REFERENCES t_admn_registerred_application(ID)
		

		#endregion Class fields


		#region Constructors

		/// <summary>
		/// Both references start as Guid.Empty, which the reference getters treat as unset and
		/// reject.
		/// </summary>
		internal protected AleaRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
			{
				m_IDRolePerm	= Guid.Empty;
				m_IDRegisterredApplication	= Guid.Empty;
				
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
		/// Resets the base state first, then the two references; m_ID is not touched here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDRolePerm	= Guid.Empty;
			m_IDRegisterredApplication	= Guid.Empty;
			
		}
		
		/// <summary>
		/// Each column is read as text and converted with DWConvertion.ToGuid, so the row must
		/// carry all three columns.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID	= DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRolePerm	= DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());
			m_IDRegisterredApplication	= DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
			
		}		
	
		/// <summary>
		/// Lazy properties are loaded before the copy so the written values are complete. Each
		/// value goes to its column's index in arr; DataColumnCollection.IndexOf returns -1 for an
		/// unknown name, so the assignment throws unless dt holds all three columns.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			if (!LazyLoaded())
				{
					LoadLazyProperties(true);
				}
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLEPERM)] = m_IDRolePerm;
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = m_IDRegisterredApplication;
		}
	
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
				{
				}
		}
	
		/// <summary>
		/// Returns false only when Update itself fails. An invalid object, or one that is neither
		/// checked out nor new, is skipped and reports true.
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
		public AleaRegisterredRolePermissions	Parent
		{
			get
			{
				// OnAccess runs before the parent is handed out; the explicit cast throws if the
				// stored parent is some other collection type.
				OnAccess();
				return (AleaRegisterredRolePermissions)m_Parent;
			}
		}

		[ComVisible(true), DispId(50002), Description("return the AleaRegisterredRolePermissionHistories collection")]
		public AleaRegisterredRolePermissionHistories History
		{ 
			get
			{
				try
				{
                    // A fresh history collection is built and initialised from this object on
                    // every read, so separate reads never share an instance.
                    AleaRegisterredRolePermissionHistories h = new AleaRegisterredRolePermissionHistories(Root);
					h.Init(this);
					return h;
				}
				catch(Exception Ex)
				{
					throw new COMTreeException(Ex);
				}
			}

		}
	

		[ComVisible(true),DispId(120), Description("referenced id of the project or model role permission object")]
		public AleaRolePermission AleaRolePermission
		{
			get	
			{
				try
				{
					// Example: a stored key 3f2b…c1 gives the filter WC_PREFIX + "ID='3F2B…C1'",
					// since Guid.ToString yields lowercase hex that ToUpper raises. The one-row
					// collection gets a null parent and this object's read-only flag, and
					// ItemByGuid picks the match.
					if (m_IDRolePerm != Guid.Empty)
					{
                        AleaRolePermissions l = Root.Factory.CreateAleaRolePermissions(null, IsReadOnly);
						l.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDRolePerm.ToString().ToUpper() + "'");
						return l.ItemByGuid(m_IDRolePerm);
					}
					// Reached only for an empty key; the catch below wraps it, so callers see a
					// COMTreeException rather than this type.
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AleaRolePermission");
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
					// When CanChange(true) returns false, the value is dropped without error and
					// SetChanged is not called.
					if (CanChange(true))
					{
						if (value != null)
						{
							// Accepts only objects under the same Root; a mismatch raises an error
							// carrying both CosID values.
							if (Root == value.Root)
							{
								m_IDRolePerm = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
									 ObjectType(), Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("AleaRolePermission");
						}
						// Runs only after a key has been stored, because every other path in this
						// block throws first.
						SetChanged();
					}
				}
				catch(Exception Ex)
				{
					throw new COMTreeException(Ex);
				}
			}
		}
		[ComVisible(true), DispId(130), Description("ID of referenced Registerred Application object")]
		public RegisterredApplication RegisterredApplication
		{
			get	
			{
				try
				{
					// Resolves the application the same way as AleaRolePermission: an empty key
					// throws, otherwise a one-row filtered collection is queried by GUID.
					if (m_IDRegisterredApplication != Guid.Empty)
					{
						FendeZo.RegisterredApplications l = Root.Factory.CreateRegisterredApplications(null, IsReadOnly);
						l.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDRegisterredApplication.ToString().ToUpper() + "'");
						return l.ItemByGuid(m_IDRegisterredApplication);
					}
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "RegisterredApplication");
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
					// Same order of checks as the AleaRolePermission setter: CanChange, then null,
					// then same Root, then store the GUID and mark the object changed.
					if (CanChange(true))
					{
						if (value != null)
						{
							if (Root == value.Root)
							{
								m_IDRegisterredApplication = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
									 ObjectType(), Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("RegisterredApplication");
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
