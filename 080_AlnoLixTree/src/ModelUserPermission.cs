/*
 * Record linking one permission and one authorization object to a project-or-model id, each held
 * only as a Guid. The constants name the data columns: DataMembers lists them, RefreshMember reads
 * them from a row, and UpdateMember writes them into a row array at the matching column positions.
 * The Permission, AuthorizationObject and Model properties resolve their Guid to an object, first
 * from the root cache and otherwise through a freshly initialized collection filtered on that ID.
 * Their setters store only the target's identification, after checking that it belongs to the same
 * root. Lazy loading is off and no child collections exist, so saving touches only this record.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.SSO;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>ModelUserPermission Class</summary>
	public class ModelUserPermission : DataObjectBase
	{
		internal const string CLASSNAME = "ModelUserPermission";
		/// <summary>
		/// ObjectType and ObjectName both report this value rather than CLASSNAME.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelUserPermission";
		/// <summary>
		/// Drives both IsSsoMember and SupportLazyLoading, so with false lazy loading is off and
		/// LoadLazy has nothing to do.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPERMISSION = "IDPermission";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		private System.Guid m_ID;
		private System.Guid m_IDPermission; // is FixedReferenceWrapper private (FixedReferenceOrVariableID)
		private System.Guid m_IDAuthorizationObject; // is FixedReferenceWrapper private (FixedReferenceOrVariableID)
		private System.Guid m_IDProjectOrModel; // is FixedReferenceWrapper private (FixedReferenceOrVariableID)
		
		public static string Property_ID { get {return MEMBER_ID;} }
		public static string Property_IDPermission { get {return MEMBER_IDPERMISSION;} }
		public static string Property_IDAuthorizationObject { get {return MEMBER_IDAUTHORIZATIONOBJECT;} }
		public static string Property_IDProjectOrModel { get {return MEMBER_IDPROJECTORMODEL;} }


		/// <summary>
		/// Column names this object reads and writes, in the same order as the MEMBER_ constants.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
		   return new System.Collections.Specialized.StringCollection(){MEMBER_ID, MEMBER_IDPERMISSION, MEMBER_IDAUTHORIZATIONOBJECT, MEMBER_IDPROJECTORMODEL};
		}


		#region Constructor and factory methods
		protected internal ModelUserPermission(DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly){}

		#endregion Constructor and factory methods

		#region DataObjectBase Overrides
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
		
		/// <summary>
		/// The record has no name, so an empty string is returned without any OnAccess call.
		/// </summary>
		public override string IdentificationName()
		{
			return string.Empty;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		
		protected override void RefreshCollections()
		{
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		/// <summary>
		/// Resets the three references to Guid.Empty after the base reset; m_ID is left unchanged
		/// here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear ();
			m_IDPermission = Guid.Empty;
m_IDAuthorizationObject = Guid.Empty;
m_IDProjectOrModel = Guid.Empty;
		}

		internal override bool SupportLazyLoading()
		{
			return OBJECTGROUP_SSO;
		}
				
		/// <summary>
		/// Each column goes through its string form and is then converted to a Guid by
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
		}

		/// <summary>
		/// Each value is placed in arr at the index of its named column in dt, so the array must be
		/// sized for dt's columns.
		/// </summary>
		protected override void UpdateMember(DataTable dt,ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
		}
		
		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(IsValid)
			{
			}
		}
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		
		/// <summary>
		/// No child collections exist, so only this record is written: a valid member that is
		/// checked out or new calls Update. False is returned only when Update fails, and any other
		/// member returns true without writing.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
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
		#endregion DataObjectBase Overrides

		#region Fixed Members
		/// <summary>
		/// Returned straight from the field, without the OnAccess call that Parent makes.
		/// </summary>
		public System.Guid ID { get { return m_ID; } }

		public ModelUserPermissions Parent
		{
			get 
			{
				OnAccess();
				return (ModelUserPermissions) m_Parent;
			}
		}

		/// <summary>
		/// Asks the factory for a history collection on every read, passing the root and this
		/// object.
		/// </summary>
		public ModelUserPermissionHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelUserPermissionHistories(this.Root(), this);
			}
		}
		#endregion Fixed Members

		#region Additional Properties (TVDataAccessTool: {Protected})

		#region prop set PermissionID
		/// <summary>
		/// Raw foreign key. The internal setter skips the CanChange and SetChanged steps that the
		/// Permission setter performs.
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
		/// <summary>
		/// Setter: when AllowSetterToRefreshMember is set, OnAccess runs first, and nothing changes
		/// unless CanChange(true) allows it. A null value throws DWCoreEmptyArgumentException, a
		/// value from another root throws InconsistentMemberPropertyException, and only a
		/// successful assignment reaches SetChanged.
		/// </summary>
		public Permission Permission
		{
			set
			{
				if(Root().AllowSetterToRefreshMember) OnAccess(); // for validation, checkout, read-only, Collection.Changed()
				if(CanChange(true))
				{
					if(value!=null)
					{
						if(Root() == value.Root())
						{
							m_IDPermission = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Permission");
					}
					SetChanged();
				}
			} 
			// Getter: Guid.Empty throws EmptyMemberPropertyException. A cached Permission with
			// that id is returned directly. Otherwise a parentless Permissions collection is
			// initialized with an ID filter built from the upper-cased Guid and then indexed by
			// the id, which returns null or throws according to the root's IndexerThrowsException.
			get
			{
				if(m_IDPermission != System.Guid.Empty)
				{
					ITreeBase cachedObj = this.Root().Cache.GetObject(m_IDPermission);
					if (cachedObj is Permission)
						return (Permission) cachedObj;

					Permissions objs = this.Root().Factory.CreatePermissions(null, IsReadOnly);
					objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
					return objs[m_IDPermission];
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Permission");
				}
			}
		} 			
		#endregion prop set PermissionID

		#region prop set AuthorizationObjectID
		/// <summary>
		/// Same raw-key pattern as PermissionID, for the authorization object reference.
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
			set
			{
				if(Root().AllowSetterToRefreshMember) OnAccess(); // for validation, checkout, read-only, Collection.Changed()
				if(CanChange(true))
				{
					if(value!=null)
					{
						if(Root() == value.Root())
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					}
					SetChanged();
				}
			} 
			// Resolved like Permission: the cache is tried first, then an ID-filtered
			// AuthorizationObjects collection; an empty id throws.
			get
			{
				if(m_IDAuthorizationObject != System.Guid.Empty)
				{
					ITreeBase cachedObj = this.Root().Cache.GetObject(m_IDAuthorizationObject);
					if (cachedObj is AuthorizationObject)
						return (AuthorizationObject) cachedObj;

					AuthorizationObjects objs = this.Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
					objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
					return objs[m_IDAuthorizationObject];
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
				}
			}
		} 			
		#endregion prop set AuthorizationObjectID

		#region prop set ModelID
		/// <summary>
		/// Backed by the IDProjectOrModel column; the internal setter bypasses change tracking.
		/// </summary>
		public System.Guid ModelID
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
		public Model Model
		{
			set
			{
				if(Root().AllowSetterToRefreshMember) OnAccess(); // for validation, checkout, read-only, Collection.Changed()
				if(CanChange(true))
				{
					if(value!=null)
					{
						if(Root() == value.Root())
						{
							m_IDProjectOrModel = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Model");
					}
					SetChanged();
				}
			} 
			// A cached object with this id that is not a Model is passed over, and the Models
			// collection is queried instead.
			get
			{
				if(m_IDProjectOrModel != System.Guid.Empty)
				{
					ITreeBase cachedObj = this.Root().Cache.GetObject(m_IDProjectOrModel);
					if (cachedObj is Model)
						return (Model) cachedObj;

					Models objs = this.Root().Factory.CreateModels(null, IsReadOnly);
					objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
					return objs[m_IDProjectOrModel];
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Model");
				}
			}
		} 			
		#endregion prop set ModelID
		#endregion Additional Properties (TVDataAccessTool: {Protected})
	}
}
