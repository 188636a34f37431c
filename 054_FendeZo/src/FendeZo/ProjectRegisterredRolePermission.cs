/*
 * Links one project or model role permission to one registered application, stored as a data
 * object with three GUIDs: its own ID and the IDs of the two referenced objects. The
 * DataObjectBase machinery fills these fields from a DataRow through RefreshMember and writes them
 * back into a row array through UpdateMember, matched by the column-name constants. The two
 * reference properties turn a stored GUID into a live object by loading a one-row collection from
 * the same Root. Their setters accept only objects from that Root and then mark this object
 * changed.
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
	[Guid("f2c9f666-45ae-4c08-ade8-13b3192f1843"),
	Description("Map of project or model role permission to registerred application")]
	public class ProjectRegisterredRolePermission :
	DataObjectBase
	{
		#region Internal Variables
		/// <summary>
		/// Returned by both ObjectType and ObjectName, so any code that keys on the object type
		/// sees this string, not the class name.
		/// </summary>
		internal const string OBJECT_TYPE = "RegisterredModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// Column names used by both RefreshMember and UpdateMember; each must match a column of
		/// the backing table.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLEPERM = "IDRolePerm";
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";
		private System.Guid m_ID;
		/// <summary>
		/// Guid.Empty here means no role permission is set; the ProjectRolePermission getter throws
		/// in that case.
		/// </summary>
		private System.Guid m_IDRolePerm;
		private System.Guid m_IDRegisterredApplication;
		#endregion Internal Variables


		#region Internal Constructors
		protected internal ProjectRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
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
		/// After the base reset, both reference IDs go back to Guid.Empty, so both reference
		/// getters throw until new values are assigned.
		/// </summary>
		protected internal override void Clear()
		{   
			base.Clear();
			m_IDRolePerm = System.Guid.Empty;
			m_IDRegisterredApplication = System.Guid.Empty;
		}

		/// <summary>
		/// Each column value is turned into its string form before DWConvertion.ToGuid converts it;
		/// a column name missing from the row makes the DataRow indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
		               
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRolePerm = DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
		}
	    
		/// <summary>
		/// Fills the caller's row array at the positions the three columns hold in dt, after
		/// loading lazy properties if they are not yet loaded. DataColumnCollection.IndexOf returns
		/// -1 for an absent column, so dt must contain all three or the array write throws.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref System.Object[] arr)
		{    
			if (LazyLoaded() == false)
				LoadLazyProperties(true);
		        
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
		/// Saves only when the object is valid and is either checked out or new. Returns false only
		/// when Update reports failure, and true in every other case, including when nothing was
		/// saved; no child collection is visited.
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
		public ProjectRegisterredRolePermissions Parent
		{
			get
			{ 
				// OnAccess runs before the parent is handed out; the cast throws
				// InvalidCastException if the parent collection is of another type.
				OnAccess();
				return (ProjectRegisterredRolePermissions) m_Parent;
			}
		}

		[Description("return the ProjectRegisterredRolePermissionHistories collection")]
		[DispId(50002)]
		public ProjectRegisterredRolePermissionHistories History
		{
			get
			{
				try
				{
					// A fresh history collection is created and initialised with this object on
					// every read, and any failure comes back wrapped in COMTreeException.
					ProjectRegisterredRolePermissionHistories projectRegisterredRolePermissionHistories = new ProjectRegisterredRolePermissionHistories(this.Root); 
					projectRegisterredRolePermissionHistories.Init(this);
					return projectRegisterredRolePermissionHistories;
				}
				catch(Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		[DispId(120)]
		[Description("referenced id of the project or model role permission object")]
		public ProjectRolePermission ProjectRolePermission
		{
			get
			{
				try
				{ 
					// Loads only the referenced row. A new collection with no parent and this
					// object's read-only flag is filtered by WC_PREFIX plus ID='<upper-case
					// GUID>', e.g. ID='0F8FAD5B-D9CB-469F-A165-70867728950E', and the item is then
					// picked by GUID. An empty ID throws EmptyMemberPropertyException, which, like
					// every other failure in this getter, reaches the caller wrapped in
					// COMTreeException.
					if(m_IDRolePerm != System.Guid.Empty)
					{
						ProjectRolePermissions ProjectRolePermissions = Root.Factory.CreateProjectRolePermissions(null, this.IsReadOnly);
						ProjectRolePermissions.Init(DataObjectBase.WC_PREFIX + "ID='"+m_IDRolePerm.ToString().ToUpper()+"'");
						return ProjectRolePermissions.ItemByGuid(m_IDRolePerm);
					}
					else
					{
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ProjectRolePermission");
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
					// If CanChange(true) returns false, the setter returns without touching the
					// field. Otherwise a null value or a value from a different Root throws,
					// wrapped in COMTreeException, and only a successful assignment reaches
					// SetChanged.
					if(CanChange(true))
					{
						if(value != null)
						{ 
							if(this.Root == value.Root)
							{
								m_IDRolePerm = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("ProjectRolePermission");   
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
					// Same one-row lookup as ProjectRolePermission, run against the registered
					// application collection with IDRegisterredApplication.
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
					// Follows the same CanChange, null and same-Root checks as the
					// ProjectRolePermission setter before storing the application's ID.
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
