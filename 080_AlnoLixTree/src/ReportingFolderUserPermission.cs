/*
 * Represents one permission link tying a reporting folder, an authorization object and a
 * permission together, each held as a Guid. The four column names in the constants drive
 * RefreshMember, which reads a data row into the fields, and UpdateMember, which writes the fields
 * into a row array for the base class to save. The object-valued properties resolve a stored ID
 * first through the root's cache, then through a collection loaded with an ID where clause. Their
 * setters check changeability, null and the root before storing the new ID and marking the object
 * changed.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ReportingFolderUserPermission.
	/// </summary>
	public class ReportingFolderUserPermission : DataObjectBase
	{
		#region Constantes
		internal const string	CLASSNAME	                  = "ReportingFolderUserPermission";
		/// <summary>
		/// ObjectType and ObjectName report this value to the rest of the tree, not CLASSNAME.
		/// </summary>
		internal const string	OBJECT_TYPE 	              = "ReportingObjectUserPermission";
		internal const bool 	OBJECTGROUP_SSO  	          = false;
		//
		internal const string	MEMBER_ID					 = "ID";
		internal const string	MEMBER_IDFOLDERREPORT 		 = "IDFolderReport";
		internal const string	MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string	MEMBER_IDPERMISSION          = "IDPermission";
		#endregion
		//	---------------
		//	properties
		//	---------------
		private	    Guid	m_ID;
		private     Guid	m_IDFolderReport;
		private     Guid	m_IDAuthorizationObject;
		private     Guid	m_IDPermission;

		#region Properties PropertyID			
		public static string Property_ID { get { return MEMBER_ID; } }
		#endregion
		#region Properties PropertyIDFolderReport			
		public static string Property_IDFolderReport { get { return MEMBER_IDFOLDERREPORT; } }
		#endregion
		#region Properties PropertyIDAuthorizationObject			
		public static string Property_IDAuthorizationObject { get { return MEMBER_IDAUTHORIZATIONOBJECT; } }
		#endregion
		#region Properties PropertyIDPermission			
		public static string Property_IDPermission { get { return MEMBER_IDPERMISSION; } }
		#endregion

		/// <summary>
		/// These are the same four column names that RefreshMember reads and UpdateMember writes.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection res = new StringCollection();
			// Data Management
			res.AddRange(new string[] { MEMBER_ID,MEMBER_IDFOLDERREPORT,MEMBER_IDAUTHORIZATIONOBJECT,MEMBER_IDPERMISSION });
			return res;
		}
		//
		//	--------------------
		//	Constructor
		//	--------------------
		protected internal ReportingFolderUserPermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}
		//
				
		#region ID Management


		public override Guid Identification()
		{
			return this.m_ID;
		}

		internal override void Identification(Guid ID)
		{
			this.m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return ReportingFolderUserPermission.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return ReportingFolderUserPermission.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}
		
		/// <summary>
		/// The object has no name, so the identification name is always empty and MakeNameUnique
		/// has nothing to adjust.
		/// </summary>
		public override string IdentificationName()
		{
			return string.Empty;
		}

		public override string ObjectType()
		{
			return ReportingFolderUserPermission.OBJECT_TYPE;
		}
		public static string ObjectName()
		{
			return  ReportingFolderUserPermission.OBJECT_TYPE;
		}
		//
		#endregion
		//	---------------------
		//	Object initialisation
		//	---------------------
		protected override void RefreshCollections()
		{
			// There are no child collections to refresh; the method only returns early for an
			// empty ID and does nothing otherwise.
			if (this.ID == Guid.Empty)
			{
				return;
			}
		}
		//	-------------------
		//	Make name unique
		//	-------------------
		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		#region ClearDatabase
		//
		//	-------------
		//	Clear
		//	-------------
		//
		protected internal override void Clear()
		{
			// Only the three reference IDs are reset in this method; m_ID is left as it is here.
			base.Clear();
			this.m_IDFolderReport = Guid.Empty;
			this.m_IDAuthorizationObject = Guid.Empty;
			this.m_IDPermission = Guid.Empty;
		}
		#endregion
		//
		//-------------------
		//TemplateVersion=4.0.0.1
		
		//Eof TemplateVersion
		//-------------------
		#region Load Database
		//
		//	-------------------
		//	Load lazy objects
		//	-------------------
		internal override bool SupportLazyLoading()
		{
			// RefreshMember fills every field from one row, so nothing is deferred to LoadLazy.
			return false;
		}
		//	------------
		//	RefreshDB
		//	------------
		internal override void RefreshMember(DataRow dr)
		{
			// Each column is read through ToString and DWConvertion.ToGuid, so the row must carry
			// all four columns named in DataMembers.
			this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			this.m_IDFolderReport = DWConvertion.ToGuid(dr[MEMBER_IDFOLDERREPORT].ToString());
			this.m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			this.m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
		}
		//
		#endregion
		#region Update database
		//	-------------------
		//	Update to db
		//	-------------------
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Values are placed at the table's own column positions, so the array order need not
			// match DataMembers; a missing column makes IndexOf return -1 and the write throws
			// IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = this.m_IDFolderReport;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = this.m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = this.m_IDPermission;
		}
		//
		//	------------
		//	callbackk after the update
		//	------------
		protected override void UpdateMemberFinished() {}
		//
		//	-------------------
		//	Load lazy objects
		//	-------------------
		//
		//-------------------
		//TemplateVersion=4.0.0.1
		
		//Eof TemplateVersion
		//-------------------
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			//	in caseof refresh it is necessery to set the properties back to non instantiated
			//	the accessor field is checked and the corresponding properties is instantiated only if the corresponding flag is false
			if (IsValid == false) 
				return;
		}

		//	-------------------
		//	Free lazy objects
		//	-------------------
		protected override void FreeUnchangedLazyProperties(bool recursive) {}
		//
		#endregion
		#region Internal update
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is new or checked out is saved. An invalid or unchanged one
			// returns true with no database call, and false comes only from a failed Update. There
			// are no child collections to walk, whatever recursive says.
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException)) 
						return false;
				}
			}
			return true;
		}
		//
		#endregion
		#region Public Properties
		public Guid ID
		{
			get
			{
				return this.m_ID;
			}
		}
		public ReportingFolderUserPermissions Parent
		{
			get
			{
				this.OnAccess();
				// m_Parent is the base class's parent collection; the cast throws
				// InvalidCastException if it holds another collection type.
				return (ReportingFolderUserPermissions)this.m_Parent;
			}
		}
		//
			
		//
				
		
		
		public ReportingFolderUserPermissionHistories History
		{
			// Each read builds a new history collection through the factory, with this object as
			// its parent.
			get 
			{
				//	here is a dependance to the assembly StampTree
				//	Since the history object does not have any meaning without the StampTree
				//	it can be posted here safely
				//
				ReportingFolderUserPermissionHistories ReportingFolderUserPermissionHistoriesObj = Root().Factory.CreateReportingFolderUserPermissionHistories(Root(), this);
				//
				return ReportingFolderUserPermissionHistoriesObj;
			}
		}
		//
			
			

		
		//Begin TemplateMemberID,TemplateMemberCreate
		
		public System.Guid ReportingFolderID
		{
			
			get
			{	
				return this.m_IDFolderReport;
			}
			// The internal setter stores the ID directly, without the CanChange, null and root
			// checks or the SetChanged call of the ReportingFolder setter.
			internal set
			{
				this.m_IDFolderReport = value;
			}
		}
		public ReportingFolder ReportingFolder
		{
			
			get
			{	
				// An empty ID throws EmptyMemberPropertyException instead of returning null.
				if (this.m_IDFolderReport != Guid.Empty)
				{
					// The cache is tried first; a cached object of another type, or none, falls
					// through to the database lookup.
					ITreeBase tb = Root().Cache.GetObject(this.m_IDFolderReport);
					if (tb is ReportingFolder)
					{
						return (tb as ReportingFolder);
					}
					else
					{
						ReportingFolders theCol = Root().Factory.CreateReportingFolders(null, this.IsReadOnly);
						// The collection is filtered to the one row whose ID equals the Guid
						// written upper-case inside quotes, then indexed by that same Guid.
						theCol.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDFolderReport.ToString().ToUpper() + "'");
						return theCol[this.m_IDFolderReport];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ReportingFolder");
				}
			
	#region Security
			}
			set
			{
				
			#region Trace
				// OnAccess runs before the change only when the root allows setters to refresh the
				// member.
				if (this.Root().AllowSetterToRefreshMember){ this.OnAccess(); }
			#endregion
				// When CanChange returns false, nothing is stored and SetChanged is not called.
				if (this.CanChange(true))
				{
					if (value != null)	
					{
						// Objects are compared by their Root references; a folder from another
						// root is refused, and the exception carries both roots' CosID values.
						if (this.Root() == value.Root())
						{
							this.m_IDFolderReport = value.Identification();							
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ReportingFolder");
					}
					// SetChanged is reached only after a non-null value from the same root has
					// been stored.
					this.SetChanged();
				}
			}
	#endregion
		}
		//End TemplateMemberID,TemplateMemberCreate
		
		//Begin TemplateMemberID,TemplateMemberCreate
		
		public System.Guid AuthorizationObjectID
		{
			
			get
			{	
				return this.m_IDAuthorizationObject;
			}
			// As with ReportingFolderID, this setter skips all checks and does not mark the object
			// changed.
			internal set
			{
				this.m_IDAuthorizationObject = value;
			}
		}
		public AuthorizationObject AuthorizationObject
		{
			
			get
			{	
				// Resolution follows ReportingFolder: empty ID throws, the cache is tried, then an
				// AuthorizationObjects collection filtered by the upper-case ID.
				if (this.m_IDAuthorizationObject != Guid.Empty)
				{
					ITreeBase tb = Root().Cache.GetObject(this.m_IDAuthorizationObject);
					if (tb is AuthorizationObject)
					{
						return (tb as AuthorizationObject);
					}
					else
					{
						AuthorizationObjects theCol = Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
						theCol.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return theCol[this.m_IDAuthorizationObject];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
				}
			
	#region Security
			}
			set
			{
				
			#region Trace
				if (this.Root().AllowSetterToRefreshMember){ this.OnAccess(); }
			#endregion
				if (this.CanChange(true))
				{
					if (value != null)	
					{
						// The same root check as for the folder applies before the authorization
						// object's ID is stored.
						if (this.Root() == value.Root())
						{
							this.m_IDAuthorizationObject = value.Identification();							
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					}
					this.SetChanged();
				}
			}
	#endregion
		}
		//End TemplateMemberID,TemplateMemberCreate
		
		//Begin TemplateMemberID,TemplateMemberCreate
		
		public System.Guid PermissionID
		{
			
			get
			{	
				return this.m_IDPermission;
			}
			// The internal setter writes the raw ID with no checks and no SetChanged.
			internal set
			{
				this.m_IDPermission = value;
			}
		}
		public Permission Permission
		{
			
			get
			{	
				// Resolution follows ReportingFolder: empty ID throws, the cache is tried, then a
				// Permissions collection filtered by the upper-case ID.
				if (this.m_IDPermission != Guid.Empty)
				{
					ITreeBase tb = Root().Cache.GetObject(this.m_IDPermission);
					if (tb is Permission)
					{
						return (tb as Permission);
					}
					else
					{
						Permissions theCol = Root().Factory.CreatePermissions(null, this.IsReadOnly);
						theCol.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDPermission.ToString().ToUpper() + "'");
						return theCol[this.m_IDPermission];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Permission");
				}
			
	#region Security
			}
			set
			{
				
			#region Trace
				if (this.Root().AllowSetterToRefreshMember){ this.OnAccess(); }
			#endregion
				if (this.CanChange(true))
				{
					if (value != null)	
					{
						if (this.Root() == value.Root())
						{
							this.m_IDPermission = value.Identification();							
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Permission");
					}
					// The permission ID is marked changed only after passing the CanChange, null
					// and root checks above.
					this.SetChanged();
				}
			}
	#endregion
		}
		//End TemplateMemberID,TemplateMemberCreate
		#endregion
	}
}
