using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Tree;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	///	Represents a concrete <see cref="ModelRolePermission"/> object of type ProjectOrModelRolePermission.
	/// </summary>
	/// <remarks>
	/// This class represents a row in the table ModelRolePermission. 
	/// </remarks>
	public class ModelRolePermission : DataObjectBase
	{
		#region constant and constructor
		//Class consts
		internal const string CLASSNAME = "ModelRolePermission";
		/// <summary>
		/// Object type differs from the class name, and ObjectType and ObjectName both return this
		/// type, not CLASSNAME.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		//Member consts
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDPERMISSION = "IDPermission";

		//member variables (for String, Int and Double): not trimmed and not truncated
		private Guid m_ID = Guid.Empty;
		private Guid m_IDRole = Guid.Empty;
		private Guid m_IDPermission = Guid.Empty;
		//Child Collections
		private ModelRegisterredRolePermissions m_RegisterredRolePermissions = null;

		///<summary>
		/// Member name for ID 
		/// </summary>
		public static string Property_ID{ get{ return MEMBER_ID;} }
		///<summary>
		/// Member name for IDRole 
		/// </summary>
		public static string Property_IDRole{ get{ return MEMBER_IDROLE;} }
		///<summary>
		/// Member name for IDPermission 
		/// </summary>
		public static string Property_IDPermission{ get{ return MEMBER_IDPERMISSION;} }

		internal override StringCollection DataMembers()
		{ 
			return new StringCollection()
					   {
					   MEMBER_ID, //1
					   MEMBER_IDROLE, //2
					   MEMBER_IDPERMISSION //3
					   }; 

		}

		protected internal ModelRolePermission( DataCollectionBase Parent, bool ReadOnly ):base(Parent, ReadOnly)
		{		}
		#endregion
		#region IdentificationMethods
		/// <summary>
		///	Returns the <see cref="Guid"/> for this <see cref="ModelRolePermission"/>
		/// </summary>
		/// <returns><see cref="MEMBER_ID"/> Member type <see cref="Guid"/> Value</returns>
		public override Guid Identification(){ return m_ID; }
		internal override void Identification(Guid ID){ m_ID = ID; }
		internal override string IdentificationColumn(){ return MEMBER_ID; }
		/// <summary>
		/// Returns IsSso property
		/// </summary>
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}
		/// <summary>
		/// Indicates if Object's parent can be different. if true, it can trow a CosIDMismatchException
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true; 
		}
		/// <summary>
		/// Returns the Business Object typed property 
		/// </summary>
		/// <returns></returns>
		public override string IdentificationName()
		{
			// Has no name member, so the identification name is always empty.
			return string.Empty;
		}
		#endregion
		#region IObject stuff
		///<summary>
		///</summary>
		/// <returns>A internal ObjectName value of this object</returns>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		/// <summary>
		///	Return the type of this concrete object. 
		/// </summary>
		public static string ObjectName()
		{
			return OBJECT_TYPE; 
		}
		#endregion
		#region Memory  Management
		///<summary>
		/// Refreshes child collections createds thru properties. 
		///See <see cref="DataCollectionBase.ForceRefresh()"/> for more info on this remarks.
		/// </summary>
		protected override void RefreshCollections()
		{ 
			if (ID == Guid.Empty ) { return; }
			if (m_RegisterredRolePermissions != null) { m_RegisterredRolePermissions.ForceRefresh(); } 
		}
		/// <summary>
		/// Return flase for no name checking or uniqueness enforcement.
		/// </summary>
		/// <returns></returns>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Reinitializes the members of this instance
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
       	    m_IDRole = Guid.Empty;
            m_IDPermission = Guid.Empty;
            m_RegisterredRolePermissions = null;
		}
		/// <summary>
		/// Indicates if the current implementation of <see cref="DataObjectBase"/> supports lazy loading mecanism
		/// </summary>
		/// <returns></returns>
		internal override bool SupportLazyLoading()
		{
			// All columns load with the row; LoadLazy therefore has nothing to do.
			return false;
		}
		/// <summary>
		/// For persistence purpose only.
		/// Do not call this otherwise side effects may occur. 
		/// Refreshes the member variables from the DataRow. 
		/// </summary>
		/// <param name="dr">The <see cref="DataRow"/> to be get the members from</param>
		internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString()); //2
            m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString()); //3
            m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString()); //4

		}
		/// <summary>
		/// For persistence purpose only.
		/// Updates the the DataRow to Save changes in the database. 
		/// Only the Created, Modified and Removed methods should call this method. 
		/// </summary>
		/// <param name="dt">The Modified DataTable</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(ModelRolePermission.MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(ModelRolePermission.MEMBER_IDROLE)] = m_IDRole;
            arr[dt.Columns.IndexOf(ModelRolePermission.MEMBER_IDPERMISSION)] = m_IDPermission;
		}
		/// <summary>
		/// Finishes the Update session 
		/// Call for any update chield implementation jobs, if necessary
		/// </summary>
		protected override void UpdateMemberFinished()
        {
		}
		/// <summary>
		/// Call for any lazy load jobs, if necessary
		/// </summary>
		/// <param name="refresh">Indicates if the member variables's content should be refreshed or kept the same</param>
		/// <param name="dr">The <see cref="ModelRolePermission"/> ID<see cref="DataRow"/> to be get the values from</param>
		protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if( IsValid )
            {
            }	
		}
		/// <summary>
		/// Overriden by the user to free lazy properties that have not changed. <see cref="UnloadLazyProperties"/>
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if( recursive )
			{
                if (m_RegisterredRolePermissions != null) 
                {
                	m_RegisterredRolePermissions.UnloadLazyProperties(recursive);
                }
			}
		}
		/// <summary>
		/// Update this obj with it's childs.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
            if( IsValid )
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
				// Unlike ModelSubcube, child permissions are updated whether or not recursive is
				// set; the flag is only passed on.
				if (m_RegisterredRolePermissions != null && ! m_RegisterredRolePermissions.UpdateChilds(recursive, throwException) )
					return false;
            }
			return true;
		}

		#endregion
		#region IModelRolePermission Members

        /// <summary>
        /// Returns the Guid identification of this instance
        /// </summary>
        public Guid ID
        {
            get
            {
                return m_ID;
            }
        }


        /// <summary>
        /// See <see cref="ModelRolePermissions"/> for more info.
        /// </summary>
        public ModelRolePermissions Parent
        {
            get
            {
                OnAccess(); return (ModelRolePermissions)m_Parent;
            } 
        }


		public ModelRolePermissionHistories History
        {
            get
            {
				return Root().Factory.CreateModelRolePermissionHistories(Root(), this);
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="Guid"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="Guid"/> value of the member property of the object.
		///</p>
        /// </summary>
        public Guid ModelRoleID
        {
            get
            {
                return m_IDRole;
            }
            // The internal setter skips CanChange and SetChanged, so a change made through it is
            // not marked for saving.
            internal set
            {
                m_IDRole = value;
            }
        }


        public ModelRole ModelRole 
        {
            get
            {
            	if(m_IDRole != Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDRole);
					if(obj is ModelRole)
					{
						return (ModelRole)obj;
					}else
					{
					ModelRoles col = Root().Factory.CreateModelRoles(null, IsReadOnly);
					col.Init( WC_PREFIX+"ID='"+m_IDRole.ToString().ToUpper()+"'" );
					return col[m_IDRole];
					}
				}
				// Throws when no role is set, so check ModelRoleID for Guid.Empty before reading
				// this.
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ModelRole");
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                     if (value != null)
                     {
						// Only objects from the same root may be linked, since the stored ID is
						// resolved against this root's cache and database.
						if (Root() == value.Root()) { m_IDRole = value.Identification(); }
						else { throw new InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID); }
                     }
                     else { throw new DWCoreEmptyArgumentException("ModelRole"); }
                    // Reached only when the assignment succeeded; both failure cases throw before
                    // marking the object changed.
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="Guid"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="Guid"/> value of the member property of the object.
		///</p>
        /// </summary>
        public Guid PermissionID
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


        public Permission Permission 
        {
            get
            {
            	if(m_IDPermission != Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDPermission);
					if(obj is Permission)
					{
						return (Permission)obj;
					}else
					{
					Permissions col = Root().Factory.CreatePermissions(null, IsReadOnly);
					col.Init( WC_PREFIX+"ID='"+m_IDPermission.ToString().ToUpper()+"'" );
					return col[m_IDPermission];
					}
				}
				// Throws when no permission is set, so check PermissionID for Guid.Empty before
				// reading this.
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Permission");
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                     if (value != null)
                     {
						if (Root() == value.Root()) { m_IDPermission = value.Identification(); }
						else { throw new InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID); }
                     }
                     else { throw new DWCoreEmptyArgumentException("Permission"); }
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// See <see cref="ModelRegisterredRolePermissions"/> for more info
        /// </summary>
        public ModelRegisterredRolePermissions ModelRoleRegisterredRolePermissions
        {
            get
            {
            	if( m_RegisterredRolePermissions == null && Identification() != Guid.Empty )
				{					
				m_RegisterredRolePermissions = Root().Factory.CreateModelRegisterredRolePermissions( this, IsReadOnly );
				// The filter column is IDRolePerm with the uppercase ID; the load is skipped for
				// new objects.
				m_RegisterredRolePermissions.Init(WC_PREFIX+"IDRolePerm='"+Identification().ToString().ToUpper()+"'", !IsNew);
				}
            return m_RegisterredRolePermissions;
            }
        }


		#endregion
	}
}
