/*
 * Stores the link between one repository role permission and one registered application as a data
 * object with three GUID fields. RefreshMember copies a DataRow into the fields, and UpdateMember
 * copies them into a row array, both by the column-name constants. The reference properties
 * resolve a stored GUID by loading a single-row collection from this object's Root. Their setters
 * store the ID of an object from the same Root and flag the change. History returns the saved
 * earlier versions of this link.
 */
using System; 
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using AlnoLix.Tools; 
using System.Data;
using System.Data.SqlClient;

namespace FendeZo
{
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("4f3f008c-94b0-414d-9017-73bfe933dec1"),
	Description("Map of repository role permission to registerred application")]
	public class RegisterredRolePermission :
	DataObjectBase
	{
		#region Internal Variables
		/// <summary>
		/// ObjectType and ObjectName both return this string, so anything that keys on the object
		/// type finds these rows under it.
		/// </summary>
		internal const string OBJECT_TYPE = "RegisterredRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// Column names shared by RefreshMember and UpdateMember; renaming one requires the backing
		/// table's column to change with it.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPOSITORYROLEPERMISSION = "IDRepositoryRolePermission";
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";
		private System.Guid m_ID;
		/// <summary>
		/// Guid.Empty means no repository role permission is referenced, and the matching getter
		/// then throws.
		/// </summary>
		private System.Guid m_IDRepositoryRolePermission;
		private System.Guid m_IDRegisterredApplication;
		#endregion Internal Variables

		#region Internal Constructors
		protected internal RegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)  { }
		#endregion
		
		#region DataObjectBase Implementation
		[System.Runtime.InteropServices.ComVisible(false)]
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

		[System.Runtime.InteropServices.ComVisible(false)]
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
	    
		protected override void RefreshCollections()
		{
			if(ID == System.Guid.Empty.ToString())
			{
				//No new collectioN action
			}
		}
	    
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Besides the base reset, both reference IDs return to Guid.Empty, after which both
		/// reference getters throw until a setter runs.
		/// </summary>
		protected internal override void Clear()
		{   
			base.Clear();
			m_IDRepositoryRolePermission = System.Guid.Empty;
			m_IDRegisterredApplication = System.Guid.Empty;
		}

		/// <summary>
		/// Every column value is converted to a string and then to a GUID by DWConvertion.ToGuid;
		/// if the row lacks one of the three column names, the indexer throws ArgumentException.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
		               
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRepositoryRolePermission = DWConvertion.ToGuid(dr[MEMBER_IDREPOSITORYROLEPERMISSION].ToString());
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
		}
	    
		/// <summary>
		/// Lazy properties are loaded first when not yet loaded, then each field is placed at its
		/// column's index in dt. If a column is missing, IndexOf gives -1 and writing arr[-1]
		/// throws, so the table must hold all three columns.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref System.Object[] arr)
		{    
			if (LazyLoaded() == false)
				LoadLazyProperties(true);
		        
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPOSITORYROLEPERMISSION)] = m_IDRepositoryRolePermission;
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = m_IDRegisterredApplication;
		}
	    	
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{

			}
		}
		   
		/// <summary>
		/// Calls Update only when the object is valid and is either checked out or new. The result
		/// is false solely when Update reports failure; a valid object with nothing to save, or an
		/// invalid one, yields true.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!Update(throwException))
						return false;
				}
			}
			return true;
		}
		#endregion DataObjectBase Implementation
	        
		#region Properties
		[Description("read-only ID of the data object"),
		DispId(50000)]
		public string ID
		{
			get
			{
				return m_ID.ToString();
			}
		}
		[Description("Returns the parent object."),
		DispId(50001)]
		public RegisterredRolePermissions Parent
		{
			get
			{ 
				// OnAccess is called before the parent is returned; the cast fails with
				// InvalidCastException if m_Parent is not a RegisterredRolePermissions.
				OnAccess();
				return (RegisterredRolePermissions) m_Parent;
			}
		}

		[Description("return the RegisterredRolePermissionHistories collection")]
		[DispId(50002)]
		public RegisterredRolePermissionHistories History
		{
			get
			{
				try
				{
					// Every read builds and initialises a new history collection for this object;
					// exceptions come back wrapped in COMTreeException.
					RegisterredRolePermissionHistories RegisterredRolePermissionHistories = new RegisterredRolePermissionHistories(this.Root); 
					RegisterredRolePermissionHistories.Init(this);
					return RegisterredRolePermissionHistories;
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		[DispId(120)]
		[Description("referenced id of repository role permission object")]
		public RepositoryRolePermission RepositoryRolePermission
		{
			get
			{
				try
				{ 
					// Only the referenced record is loaded. A parentless collection sharing this
					// object's read-only flag is initialised with WC_PREFIX followed by ID='<GUID
					// in upper case>', and ItemByGuid then picks the item. With an empty ID,
					// EmptyMemberPropertyException is thrown and, like any error in this getter,
					// wrapped in COMTreeException.
					if(m_IDRepositoryRolePermission != System.Guid.Empty)
					{
						RepositoryRolePermissions RepositoryRolePermissions = Root.Factory.CreateRepositoryRolePermissions(null, this.IsReadOnly);
						RepositoryRolePermissions.Init(DataObjectBase.WC_PREFIX + "ID='"+m_IDRepositoryRolePermission.ToString().ToUpper()+"'");
						return RepositoryRolePermissions.ItemByGuid(m_IDRepositoryRolePermission);
					}
					else
					{
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "RepositoryRolePermission");
					}
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
			set
			{
				try
				{
					// A false CanChange(true) leaves the field as it was and raises nothing. A
					// null value or a value whose Root differs from this Root throws, wrapped in
					// COMTreeException, so SetChanged runs only after the ID has been stored.
					if(CanChange(true))
					{
						if(value != null)
						{ 
							if(this.Root == value.Root)
							{
								m_IDRepositoryRolePermission = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("RepositoryRolePermission");   
						}
						SetChanged();

					}
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				} 
			}
		}
		 
		[DispId(130)]
		[Description("ID of referenced Registerred Application object")]
		public RegisterredApplication RegisterredApplication
		{
			get
			{
				try
				{ 
					// Identical lookup pattern to RepositoryRolePermission, using the registered
					// application collection and m_IDRegisterredApplication.
					if(m_IDRegisterredApplication != System.Guid.Empty)
					{
						RegisterredApplications RegisterredApplications = Root.Factory.CreateRegisterredApplications(null, this.IsReadOnly);
						RegisterredApplications.Init(DataObjectBase.WC_PREFIX + "ID='"+m_IDRegisterredApplication.ToString().ToUpper()+"'");
						return RegisterredApplications.ItemByGuid(m_IDRegisterredApplication);
					}
					else
					{
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "RegisterredApplication");
					}
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
			set
			{
				try
				{
					// Applies the same CanChange, null and same-Root rules as the
					// RepositoryRolePermission setter before storing the application's ID.
					if(CanChange(true))
					{
						if(value != null)
						{ 
							if(this.Root == value.Root)
							{
								m_IDRegisterredApplication = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("RegisterredApplication");   
						}
						SetChanged();

					}
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				} 
			}
		}
		#endregion Properties
	 }
}
