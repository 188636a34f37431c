using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Security;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;
using AlnoLix.SSOAuthentication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Properties: ID, IDRole, ApplicationPlanningRole, IDPermission, Permission
	/// </summary>

	public class ApplicationPlanningRolePermission : DataObjectBase
	{
		#region Definitions

		/// <summary>
		/// The class name and the type string differ, and ObjectType() and ObjectName() report the
		/// type string.
		/// </summary>
		internal const String CLASSNAME = "ApplicationPlanningRolePermission";	//NOT LOCALIZABLE
		internal const String OBJECT_TYPE = "ProjectOrModelRolePermission";	//NOT LOCALIZABLE

		internal const Boolean OBJECTGROUP_SSO = false;			/*SSO*/	//NOT LOCALIZABLE

		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of ID</value>
		internal const String MEMBER_ID = "ID";				//NOT LOCALIZABLE
		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of IDRole</value>
		internal const String MEMBER_IDROLE = "IDRole";				//NOT LOCALIZABLE
		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of IDPermission</value>
		internal const String MEMBER_IDPERMISSION = "IDPermission";				//NOT LOCALIZABLE

		#endregion //Definitions

		#region Members

		/// <summary>Data field representing the value of ID</summary>
		private System.Guid m_ID;
		/// <summary>Data field representing the value of IDRole</summary>
		private System.Guid m_IDRole;
		/// <summary>Data field representing the value of IDPermission</summary>
		private System.Guid m_IDPermission;
		/// <summary>
		/// Lazy loader for dependent member collection m_RegisterredRolePermissions
		/// <para>Importance: Mandatory = 0</para>
		/// <para>Sortorder: Ascending = 1</para>
		/// <para>Relationship description: Determines all parent instances for the current right description of a role for the parent planning.</para>
		/// <para>Membername: RegisterredRolePermissions</para>
		/// <para>Getlayer: Default = 0</para>
		/// <para>Setlayer: Default = 0</para>
		/// </summary>
		private ApplicationPlanningRegisterredRolePermissions m_RegisterredRolePermissions;

		#endregion //Members

		#region Properties

		/// <summary>Link on the "ID" data member of this ApplicationPlanningRolePermission</summary>
		public static String Property_ID { get { return ApplicationPlanningRolePermission.MEMBER_ID; } }
		/// <summary>Link on the "IDRole" data member of this ApplicationPlanningRolePermission</summary>
		public static String Property_IDRole { get { return ApplicationPlanningRolePermission.MEMBER_IDROLE; } }
		/// <summary>Link on the "IDPermission" data member of this ApplicationPlanningRolePermission</summary>
		public static String Property_IDPermission { get { return ApplicationPlanningRolePermission.MEMBER_IDPERMISSION; } }

		#endregion //Properties

		#region Methods 

		/// <summary>
		/// <para>Fills a StringCollection with all data member names</para>
		/// </summary>
		/// <returns>Collection of all data member names</returns>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{		
			// These names must match the columns that RefreshMember reads and UpdateMember writes.
			StringCollection mbrs = new StringCollection ();
			mbrs.Add(ApplicationPlanningRolePermission.MEMBER_ID);
			mbrs.Add(ApplicationPlanningRolePermission.MEMBER_IDROLE);
			mbrs.Add(ApplicationPlanningRolePermission.MEMBER_IDPERMISSION);
			return mbrs; 
		}

		/// <summary>
		/// <para>Constructor of class ApplicationPlanningRolePermission</para>
		/// </summary>
		/// <param name="Parent">Link to the parent object in tree hierarchy</param>
		/// <param name="ReadOnly">Defines whether the object is to be read-only or not</param>
		protected internal ApplicationPlanningRolePermission(	DataCollectionBase Parent,
										bool ReadOnly)
											: 
										base(Parent,
										ReadOnly)
		{}
		
		/// <summary>
		/// <para>Return the identificator (GUID) of the current ApplicationPlanningRolePermission object.</para>
		/// </summary>
		/// <returns>The identificator (GUID) of the current ApplicationPlanningRolePermission object.</returns>
		public override System.Guid Identification()
		{
			return m_ID;
		}
		/// <summary>
		/// Sets the system ID of the current ApplicationPlanningRolePermission, necessary due to inheritance in C#
		/// </summary>
		/// <param name="ID">the new system ID</param>
		internal override void Identification(System.Guid ID)
		{
			m_ID  = ID;
		}

		/// <summary>
		/// Gets the name of the identification column in the tables.
		/// </summary>
		/// <returns>name of the identification column</returns>
		internal override String IdentificationColumn ()
		{
			return ApplicationPlanningRolePermission.MEMBER_ID;
		}
		internal override Boolean IsSsoMember ()
		{
			return ApplicationPlanningRolePermission.OBJECTGROUP_SSO;
		}

		/// <summary>
		/// if true OR if IsSsoMember is true, a column with a 
		/// name according to "ParentTypeColum" has to be provided
		/// </summary>
		/// <returns>true if this object collection is part of multiple parents</returns>
		internal override Boolean MultipleParentType()
		{
			 return true;
		}
		
		/// <returns>Name of the object's identification member.</returns>
		public override string IdentificationName()
		{
			return String.Empty;
		}

		/// <summary>
		/// Gets the type of this object as a string value for generic usage.
		/// </summary>
		public override String ObjectType ()
		{
			 return ApplicationPlanningRolePermission.OBJECT_TYPE;
		}
		public static String ObjectName()
		{
			 return ApplicationPlanningRolePermission.OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			if(ID == Guid.Empty)
			{
				return;
			}
			// A loaded child collection is only marked to be refreshed. A collection that was
			// never loaded stays null and is built on first access.
			if (m_RegisterredRolePermissions != null) { m_RegisterredRolePermissions.ForceRefresh(); }
		}
		///<summary> Returns true if the object name (if any) is changed to be unique in its folder</summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Clears the contents of this object so it can be filled again without any left-overs.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDRole		= System.Guid.Empty;
			m_IDPermission		= System.Guid.Empty;
			// Dropping the child collection makes the next access rebuild it for the current ID.
			m_RegisterredRolePermissions = null;
		}
		/// <summary>
		/// Indicates whether this object supports lazy loading of its members.
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// Refreshes the object data members from Server API.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			 // All three columns are read without a DBNull check, so each one is required in the
			 // row.
			 m_ID = DWConvertion.ToGuid(dr[ApplicationPlanningRolePermission.MEMBER_ID].ToString());
			 m_IDRole = DWConvertion.ToGuid(dr[ApplicationPlanningRolePermission.MEMBER_IDROLE].ToString());
			 m_IDPermission = DWConvertion.ToGuid(dr[ApplicationPlanningRolePermission.MEMBER_IDPERMISSION].ToString());
		}
		/// <summary>
		/// Transfers object data member values to the server.
		/// </summary>
		protected override void UpdateMember (DataTable dt, ref Object[] arr)
		{
			 // Both links are written as they stand. An empty GUID is stored as a value and not as
			 // DBNull.
			 arr[dt.Columns.IndexOf(ApplicationPlanningRolePermission.MEMBER_ID)] = m_ID;
			 arr[dt.Columns.IndexOf(ApplicationPlanningRolePermission.MEMBER_IDROLE)] = m_IDRole;
			 arr[dt.Columns.IndexOf(ApplicationPlanningRolePermission.MEMBER_IDPERMISSION)] = m_IDPermission;
		}
		/// <summary>
		/// Postprocessing handler, is called after the object "Update()" procedure is finished without any exception.
		/// </summary>
		protected override void UpdateMemberFinished (){}

		/// <summary>
		/// We should always have a current data row
		/// </summary>
		protected override void LoadLazy(DataRow dr , bool refresh)
		{
			if (!IsValid)
			{
				return;
			}
		}

		/// <summary>
		/// Only the recursive case reaches into the child collection. This object itself holds no
		/// lazy fields.
		/// </summary>
		protected override void FreeUnchangedLazyProperties(Boolean recursive)
		{
			if (recursive)
			{
				if (m_RegisterredRolePermissions != null)
				{
					m_RegisterredRolePermissions.UnloadLazyProperties(true);
				}
			}
		}
		///<summary>This method traverses over all subcollections which implement lazy loading</summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{																	
				// The object is saved first and then its loaded children. A failed save returns
				// false before any child is written.
				if (!(IsCheckedout || IsNew) || Update(throwException))
				{
					if (m_RegisterredRolePermissions != null)
					{
						if (!m_RegisterredRolePermissions.UpdateChilds(recursive, throwException)) 
						{ 
							return false; 
						}
					}
				}
				else
				{
					return false;
				}
			}
			return true;
		}
#endregion //Methods
#region Access methods
		/// <summary>System data field representing an identificator (GUID)</summary>
		public System.Guid ID { get { return m_ID; }}

		/// <summary>
		/// <para>Returns the linked object that represents the parent object in the tree hierarchy.</para>
		/// </summary>
		/// <value>
		/// <para>Type: ApplicationPlanningRolePermissions</para>
		/// </value>
		public ApplicationPlanningRolePermissions Parent
 		{
			get
			{  
				OnAccess();
				return (ApplicationPlanningRolePermissions)m_Parent;
			}
		}
		
		public ApplicationPlanningRolePermissionHistories History
 		{
			get
			{  
				// Every read of this property creates a new history collection.
				return Root().Factory.CreateApplicationPlanningRolePermissionHistories(Root(),this);
			}
		}
		
		/// <summary>
		/// <para>This represents the entity associated with "IDRole" with version "/main/"</para>
		/// <para>Relationship description: "Determines the role for the current right description." (with version "/main/")</para>
		/// </summary>
		public System.Guid ApplicationPlanningRoleID
		{
			get
			{
				return m_IDRole;
			}
			// This internal setter bypasses CanChange and SetChanged.
			internal set
			{
				m_IDRole = value;
			}
		}

		/// <summary>
		/// <para>This represents the entity associated with "IDRole" with version "/main/"</para>
		/// <para>Relationship description: "Determines the role for the current right description." (with version "/main/")</para>
		/// </summary>
		public ApplicationPlanningRole ApplicationPlanningRole {
			get
			{
				// The role link is required. An empty ID throws, and a non-empty ID is looked up
				// in the cache before a single-row query is run.
				if(m_IDRole != System.Guid.Empty )
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDRole);
					if (Obj is ApplicationPlanningRole)
					{
						return (ApplicationPlanningRole) Obj;
					}

					ApplicationPlanningRoles coll = Root().Factory.CreateApplicationPlanningRoles(null,IsReadOnly);
					coll.Init(WC_PREFIX+"ID='"+m_IDRole.ToString().ToUpper()+"'");
					return coll[m_IDRole];
				}
				throw new EmptyMemberPropertyException (ObjectType(),Identification(),"ApplicationPlanningRole");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if ( CanChange(true) )
				{
					// Null throws and a role from a different root throws, so the link can only be
					// set to a role in the same tree.
					if (value != null)
					{
						if (Root()==value.Root())
						{
							m_IDRole = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ApplicationPlanningRole");
					}
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// <para>This represents the entity associated with "IDPermission" with version "/main/"</para>
		/// <para>Relationship description: "Determines the correspondant user right for the current right description." (with version "/main/")</para>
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
		/// <para>This represents the entity associated with "IDPermission" with version "/main/"</para>
		/// <para>Relationship description: "Determines the correspondant user right for the current right description." (with version "/main/")</para>
		/// </summary>
		public Permission Permission {
			get
			{
				// The permission link is required in the same way as the role: an empty ID throws,
				// and the cache is checked before the query.
				if(m_IDPermission != System.Guid.Empty )
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDPermission);
					if (Obj is Permission)
					{
						return (Permission) Obj;
					}

					Permissions coll = Root().Factory.CreatePermissions(null,IsReadOnly);
					coll.Init(WC_PREFIX+"ID='"+m_IDPermission.ToString().ToUpper()+"'");
					return coll[m_IDPermission];
				}
				throw new EmptyMemberPropertyException (ObjectType(),Identification(),"Permission");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if ( CanChange(true) )
				{
					if (value != null)
					{
						if (Root()==value.Root())
						{
							m_IDPermission = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Permission");
					}
					SetChanged();
				}
			}
		}
		
		public ApplicationPlanningRegisterredRolePermissions ApplicationPlanningRoleRegisterredRolePermissions
		{
			get
			{
				// The collection is created on first access, but only once the object has an ID.
				// Until then the property returns null.
				if(m_RegisterredRolePermissions == null && Identification() != System.Guid.Empty)
				{
					m_RegisterredRolePermissions = Root().Factory.CreateApplicationPlanningRegisterredRolePermissions(this, IsReadOnly);
					// The children are filtered by IDRolePerm equal to this object's ID. The
					// second argument is false for a new object, which presumably avoids querying
					// rows that cannot exist yet.
					m_RegisterredRolePermissions.Init( WC_PREFIX+ "IDRolePerm='"+ Identification().ToString().ToUpper() +"'" , ! IsNew);
				}
				return m_RegisterredRolePermissions;
			}
		}
#endregion //Access methods
	}
}
