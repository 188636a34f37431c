/*
 * Data object that links a project or model role to a permission through two Guid keys, alongside
 * its own ID. RefreshMember reads the three columns from a DataRow, and UpdateMember writes them
 * back into a row array by column name, using the shared MEMBER_ constants. The ProjectRole and
 * Permission properties turn the stored keys into objects, first through the root cache and
 * otherwise by loading a collection filtered on the ID. A child collection of registered role
 * permissions is created on first access. While it exists, it is refreshed, saved and unloaded
 * together with this object.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using System.Drawing.Design;
using System.ComponentModel;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	///	<para> PROJECT or Model roles can deny/allow persmissions even if there is no register element writing</para>
	/// </summary>
	public class ProjectRolePermission : DataObjectBase
	{
		/// <summary>
		/// These column names are shared by DataMembers, RefreshMember, UpdateMember and
		/// ProjectRolePermissionHistory. Renaming a constant therefore changes the column used in
		/// all of them.
		/// </summary>
		internal const string CLASSNAME = "ProjectRolePermission";
		///<summary>
		///Member constant that identifies the ObjectType of this class, the value is 'ProjectOrModelRolePermission'
		///</summary> 
		internal const string OBJECT_TYPE = "ProjectOrModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDPERMISSION = "IDPermission";
    
    private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDPermission;
		/// <summary>
		/// Stays null until the ProjectRoleRegisterredRolePermissions getter creates it; every hook
		/// below skips it while it is null.
		/// </summary>
		private ProjectRegisterredRolePermissions m_RegisterredRolePermissions;
    
    public static string Property_ID
    { 
      get { return ProjectRolePermission.MEMBER_ID; }
    }
    
    public static string Property_IDRole
    { 
      get { return ProjectRolePermission.MEMBER_IDROLE; }
    }
    
    public static string Property_IDPermission
    { 
      get { return ProjectRolePermission.MEMBER_IDPERMISSION; }
    }
    

		/// <summary>
		/// Returns a new collection on every call, holding the three column names in the order ID,
		/// IDRole, IDPermission.
		/// </summary>
		internal override StringCollection DataMembers()
		{
      StringCollection sc = new StringCollection();
			sc.Add(ProjectRolePermission.MEMBER_ID);
			sc.Add(ProjectRolePermission.MEMBER_IDROLE);
			sc.Add(ProjectRolePermission.MEMBER_IDPERMISSION);
			return sc;
		}

		
		protected internal ProjectRolePermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
    }
		
	  
		public override Guid Identification()
		{
    	return m_ID;
  	}

    
		internal override void Identification(Guid ID)
		{
    	this.m_ID = ID;
  	}
    
  	internal override string IdentificationColumn()
		{
    	return ProjectRolePermission.MEMBER_ID;
  	}

    internal override bool IsSsoMember() { return ProjectRolePermission.OBJECTGROUP_SSO; }
    
    internal override bool MultipleParentType() {
      return true;
    }

    /// <summary>
    /// This object has no display name; an empty string is returned, and MakeNameUnique below
    /// reports false.
    /// </summary>
    public override string IdentificationName()
		{
    	return string.Empty;
  	}

    public override string ObjectType()
    {
      return ProjectRolePermission.OBJECT_TYPE;
    }

    public static string ObjectName()
    {
      return ProjectRolePermission.OBJECT_TYPE;
    }

    /// <summary>
    /// Does nothing for an object without an ID. It refreshes the child collection only when that
    /// collection has already been created.
    /// </summary>
    protected override void RefreshCollections()
    {
      if (ID==(Guid.Empty))
        return;
      
      if (m_RegisterredRolePermissions!=null) 
        m_RegisterredRolePermissions.ForceRefresh();
    }
    
    protected override bool MakeNameUnique()
    {
      return false;
    }
    
    
    /// <summary>
    /// Beyond the base reset, this clears both foreign keys and drops the child collection, so the
    /// collection is rebuilt and re-filtered on its next access.
    /// </summary>
    protected internal override void Clear()
    {
      base.Clear();
      m_IDRole = Guid.Empty;
      m_IDPermission = Guid.Empty;
      m_RegisterredRolePermissions = null;
    }

    internal override bool SupportLazyLoading()
    {
      return false;
    }
    
    
    /// <summary>
    /// Each value is turned into text before DWConvertion.ToGuid converts it.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
      m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
      m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
    }

    
    /// <summary>
    /// Each field goes to the slot found by the column's name. The array must be sized to the
    /// table's columns, and a missing column gives index -1, which throws.
    /// </summary>
    protected override void UpdateMember(DataTable dt, ref object[] arr)
    {
      arr[dt.Columns.IndexOf(ProjectRolePermission.MEMBER_ID)] = m_ID;
      arr[dt.Columns.IndexOf(ProjectRolePermission.MEMBER_IDROLE)] = m_IDRole;
      arr[dt.Columns.IndexOf(ProjectRolePermission.MEMBER_IDPERMISSION)] = m_IDPermission;
    }

    protected override void UpdateMemberFinished()
    {
    }

    protected override void LoadLazy(DataRow dr, bool refresh)
    {
      if (IsValid) { return; }
    }

    /// <summary>
    /// Discard lazy properties if they has not been changed
    /// </summary>
    /// <param name="recursive">If recursivity do</param>
    protected override void FreeUnchangedLazyProperties(bool recursive)
    {
			if (recursive) 
      {
      	if (m_RegisterredRolePermissions!=null) m_RegisterredRolePermissions.UnloadLazyProperties(true);
			}
    }

    /// <summary>
		/// Update object in the server. Update the childs recursively if indicated
		/// </summary>
		/// <param name="recursive">If recursivity do</param>
		/// <param name="throwException">If throwException true, throws exception if something fails. Otherwise, not</param>
		/// <returns>if the operation finishes successfully</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
      // An invalid object returns true without saving anything. A checked-out or new object is
      // saved first, and a failed save returns false before any child is touched. Then the child
      // collection, if created, is saved. For example, an unchanged valid object only passes the
      // call on to its children.
      if (IsValid)
      {
        if (IsCheckedout || IsNew)
        {
					if (!Update(throwException)) 
            return false;
        }
        
				if (m_RegisterredRolePermissions!=null && !m_RegisterredRolePermissions.UpdateChilds(recursive, throwException)) return false;
      }
      return true;
    }
  
		/// <summary>
		/// Unlike Parent, this getter does not call OnAccess.
		/// </summary>
		public Guid ID
		{
			get
			{
        return m_ID;
				}
		}

		public ProjectRolePermissions Parent
		{
			get
			{
    		OnAccess();
				return (ProjectRolePermissions)m_Parent;
				}
		}

		/// <summary>
		/// Every access asks the factory for a histories object tied to this instance.
		/// </summary>
		public ProjectRolePermissionHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectRolePermissionHistories(this.Root(), this);
			}
		}

		#region Properties Involved in the foreign keys with another objects
		/// <summary>
		/// A guid which identifies the object involved by the member property ProjectRole
		/// </summary>
		public Guid ProjectRoleID
		{
      get
      {
        return m_IDRole;
      }
      
      // The internal setter stores the key directly, skipping the CanChange check and SetChanged
      // that the ProjectRole setter applies.
      internal set
      {
        m_IDRole = value;
      }
    }

    /// <summary>
		/// <para>ProjectRole: Gets a project role</para>
		/// </summary>
		public ProjectRole ProjectRole
		{
      // An empty key throws EmptyMemberPropertyException. A cached ProjectRole is returned
      // directly; otherwise a collection filtered to that ID is loaded, and its Guid indexer
      // decides the result.
      get
      {
        if (m_IDRole!=System.Guid.Empty)
        {
          ITreeBase oTmp = this.Root().Cache.GetObject(m_IDRole);
          
          if (oTmp is ProjectRole) 
          {
            return (ProjectRole)oTmp;
          }
          else
          {
  					ProjectRoles coll = this.Root().Factory.CreateProjectRoles(null, this.IsReadOnly);
            // The filter embeds the upper-cased Guid, for example
            // ID='3F2504E0-4F89-11D3-9A0C-0305E82C3301'.
            coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
  					return coll[m_IDRole];
          }
        }
        else
        {
          throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ProjectRole" );
        }
      }
			// When CanChange refuses, the call returns silently. A null value throws
			// DWCoreEmptyArgumentException, and a role from a different Root throws
			// InconsistentMemberPropertyException. Only the Guid is kept, and the object is then
			// marked changed.
			set
			{
				if (this.Root().AllowSetterToRefreshMember) { OnAccess(); }
				if (CanChange(true))
				{
					if (value != null	) 
					{
						if (this.Root() == value.Root())
						{
						  m_IDRole = value.Identification();
            }
            else
            {
              throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
            }
          }
          else
          {
            throw new DWCoreEmptyArgumentException("ProjectRole");
          }
					SetChanged();
				}
			}
    }

		/// <summary>
		/// A guid which identifies the object involved by the member property Permission
		/// </summary>
		public Guid PermissionID
		{
      get
      {
        return m_IDPermission;
      }
      
      // Like ProjectRoleID, this internal setter bypasses CanChange and SetChanged.
      internal set
      {
        m_IDPermission = value;
      }
    }

		public Permission Permission
		{
      // Follows the same pattern as ProjectRole: an empty key throws, a cache hit is returned, and
      // otherwise the result comes from a Permissions collection filtered on the upper-cased ID.
      get
      {
        if (m_IDPermission!=System.Guid.Empty)
        {
          ITreeBase oTmp = this.Root().Cache.GetObject(m_IDPermission);
          
          if (oTmp is Permission) 
          {
            return (Permission)oTmp;
          }
          else
          {
  					Permissions coll = this.Root().Factory.CreatePermissions(null, this.IsReadOnly);
            coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
  					return coll[m_IDPermission];
          }
        }
        else
        {
          throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Permission" );
        }
      }
			// Follows the same rules as the ProjectRole setter: a silent no-op when CanChange
			// refuses, a throw on null or on a foreign Root, and SetChanged after storing the
			// Guid.
			set
			{
				if (this.Root().AllowSetterToRefreshMember) { OnAccess(); }
				if (CanChange(true))
				{
					if (value != null	) 
					{
						if (this.Root() == value.Root())
						{
						  m_IDPermission = value.Identification();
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
					SetChanged();
				}
			}
		}
		#endregion
		#region Related Objects Lists
		/// <summary>
    /// <para>ProjectRoleRegisterredRolePermissions: Gets a list of elements that reference to this role permission</para>
    ///</summary>
		public ProjectRegisterredRolePermissions ProjectRoleRegisterredRolePermissions
		{
			get
			{
				// Returns null while this object has no ID. The filter matches the IDRolePerm
				// column against this object's upper-cased ID. Init's second argument is !IsNew,
				// so a new object passes false.
				if (m_RegisterredRolePermissions==null && this.Identification()!=System.Guid.Empty)
				{
					m_RegisterredRolePermissions = this.Root().Factory.CreateProjectRegisterredRolePermissions(this, this.IsReadOnly);
					m_RegisterredRolePermissions.Init(DataObjectBase.WC_PREFIX + "IDRolePerm='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
				}
			  return m_RegisterredRolePermissions;
			}
		}
    
		#endregion
	}
}
