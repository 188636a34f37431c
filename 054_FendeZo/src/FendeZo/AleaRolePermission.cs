/*
 * Links one role to one permission by storing their two Guids next to its own ID, loaded from a
 * DataRow and written back into a save array by column position. The AleaRole and Permission
 * getters look up the stored IDs each time they are read, by building a collection filtered to
 * that one ID. The setters store only the ID of an object that shares this object's Root. A child
 * collection of registered role permissions is created on first access and takes part in refresh,
 * clear and save.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace  FendeZo{
	/// <summary>
	/// Map of project/model role to permission
	/// </summary>
	[Description("Map of project/model role to permission")]
    [ComVisible(true)]
    [Guid("f4d88c9a-cbbd-477d-90e0-f70b85a0c1fe"), ClassInterface(ClassInterfaceType.AutoDual)]
	public class AleaRolePermission : DataObjectBase 
	{

		#region definitions
		/// <summary>
		/// The type string returned by ObjectType and ObjectName differs from the class name.
		/// </summary>
		internal const string OBJECT_TYPE				= "ProjectOrModelRolePermission";
		internal const bool	OBJECTGROUP_SSO				= false;

		/// <summary>
		/// Column names used both to read rows in RefreshMember and to find slots in UpdateMember.
		/// </summary>
		internal const string MEMBER_ID					= "ID";
		internal const string MEMBER_IDROLE				= "IDRole";
		internal const string MEMBER_IDPERMISSION		= "IDPermission";
		#endregion
		
		#region members
		private Guid		m_ID;
		private Guid		m_IDRole;
		private Guid		m_IDPermission;

        /// <summary>
        /// Null until the AleaRegisterredRolePermissions getter first builds it; Clear sets it back
        /// to null.
        /// </summary>
        private AleaRegisterredRolePermissions m_RegisterredRolePermissions = null;
		#endregion
		
	
		#region construction
		internal protected AleaRolePermission (DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{
		}
		#endregion
				
		#region abstract methods
		[ComVisible(false)]
		public override Guid Identification() {return m_ID;}

		internal override void Identification(Guid ID) {m_ID= ID;}

		internal override string IdentificationColumn() {return MEMBER_ID;}

		internal override bool IsSsoMember() {return OBJECTGROUP_SSO;}
		
		internal override bool MultipleParentType(){return true;}

		[ComVisible(false)]
		public override string IdentificationName()
		{
			// This object has no name column, so its identification name is always empty, and no
			// OnAccess call is made.
			return String.Empty; 
		}

		[ComVisible(false)]
		public override string ObjectType(){return OBJECT_TYPE;}

		[ComVisible(false)]
		public static string ObjectName(){return OBJECT_TYPE;}

		protected override void RefreshCollections()
		{	
			// Skips the refresh for an object that has no ID yet; only a child collection that was
			// already created is refreshed.
			if (this.ID == Guid.Empty.ToString())
							return;
			if (this.m_RegisterredRolePermissions != null)
				this.m_RegisterredRolePermissions.ForceRefresh();
		}

		protected override bool MakeNameUnique(){return false;}

		/// <summary>
		/// reset the object
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			// Resetting to Guid.Empty makes the AleaRole and Permission getters throw
			// EmptyMemberPropertyException until new values are set.
			m_IDRole				= Guid.Empty;				
			m_IDPermission			= Guid.Empty;				
			
			m_RegisterredRolePermissions = null;
		}

	    /// <summary>
	    /// Get all values from the datarow 
	    /// </summary>
	    internal override void RefreshMember(System.Data.DataRow dr)
	    {
	        // All three Guids are converted from the column's string form.
	        m_ID				    = DWConvertion.ToGuid(dr[AleaRolePermission.MEMBER_ID].ToString());
	        m_IDRole				= DWConvertion.ToGuid(dr[AleaRolePermission.MEMBER_IDROLE].ToString());
	        m_IDPermission		    = DWConvertion.ToGuid(dr[AleaRolePermission.MEMBER_IDPERMISSION].ToString());
	    }

	    /// <summary>
	    /// update all values in the array that will be send to server on save. 
	    /// </summary>
	    protected override void UpdateMember(DataTable dt, ref object[] arr)
	    {
			if (!LazyLoaded()) LoadLazyProperties(true);
			
	        // Guids are written as they are, including Guid.Empty; there is no DBNull mapping for
	        // these columns.
	        arr[dt.Columns.IndexOf(AleaRolePermission.MEMBER_ID)]               = m_ID;
	        arr[dt.Columns.IndexOf(AleaRolePermission.MEMBER_IDROLE)]           = m_IDRole;
	        arr[dt.Columns.IndexOf(AleaRolePermission.MEMBER_IDPERMISSION)]     = m_IDPermission;
	    }

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// There are no lazy members here; only the validity check runs.
			if (!this.IsValid) return;
		}
		/// <summary>
		/// Saves itself when checked out or new, then saves the child collection if it exists; the
		/// first failure returns false and stops the chain.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
					if (!Update(throwException)) return false;
                if (this.m_RegisterredRolePermissions != null)
                    if (!this.m_RegisterredRolePermissions.UpdateChilds(recursive, throwException)) return false;
			}
			return true;
		}
		#endregion
			
		#region Properties
		/// <summary>
		/// Read-only ID of the object.
		/// </summary>
		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID{get {return m_ID.ToString();}}
		
		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001)]
		[Description("Returns the parent object.")]
		public AleaRolePermissions Parent
		{
			get{
				OnAccess();
				return (AleaRolePermissions)this.m_Parent;
			}
		}

		/// <summary>
		/// Property History returns the object history.
		/// </summary>
		[DispId(50002)]
		[Description("return the AleaRolePermissionHistories collection")]
		public AleaRolePermissionHistories History
		{
			get{
				try
				{
					AleaRolePermissionHistories hist = new AleaRolePermissionHistories(this.Root);
					hist.Init(this);
					return hist;
				}
				catch (Exception e){throw new COMTreeException(e);}
			}
		}

		#region members
		#region Referenced members

		/// <summary>
		/// Referenced ID of the application or model role. <P>
		/// </summary>
		[DispId(110)]
		[Description("Referenced ID of the application or model role")]
		public AleaRole AleaRole 
		{
			get 
			{
				try
				{
					// Nothing is cached: every read creates a parentless collection filtered to
					// the one ID and looks the role up in it, so a changed m_IDRole is seen on the
					// next read.
					if(this.m_IDRole != Guid.Empty)
					{
						AleaRoles list = this.Root.Factory.CreateAleaRoles(null, this.IsReadOnly);
						list.Init(WC_PREFIX + "ID='" + this.m_IDRole.ToString().ToUpper() + "'");
						return list.ItemByGuid(m_IDRole);
					}
					else
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AleaRole");
				}
				catch (Exception e)
				{
					// Every failure, including the empty-member exception thrown just above,
					// leaves this getter as a COMTreeException.
					throw new COMTreeException(e);
				}
			}
			set 
			{
				try
				{
					if (this.CanChange(true))
					{
						if(value != null)
						{
							// Only an object from the same Root is accepted, and only its ID is
							// kept; a different Root throws InconsistentMemberPropertyException
							// carrying both CosIDs.
							if(this.Root == value.Root)
                                this.m_IDRole = value.Identification(); 
							else
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
						}
						else 
							throw new DWCoreEmptyArgumentException("AleaRole");

						// Reached only after the ID was stored, so a rejected value never marks
						// the object as changed.
						this.SetChanged();
					}
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}			
			}
		}

		/// <summary>
		/// Referenced ID of the permission. <P>
		/// </summary>
		[DispId(120)]
		[Description("Referenced ID of the permission")]
		public Permission Permission 
		{
			get 
			{
				try
				{
					// Works like the AleaRole getter, but queries the Permissions collection for
					// m_IDPermission.
					if(this.m_IDPermission != Guid.Empty)
					{
						Permissions list = this.Root.Factory.CreatePermissions(null, this.IsReadOnly);
						list.Init(WC_PREFIX + "ID='" + this.m_IDPermission.ToString().ToUpper() + "'");
						return list.ItemByGuid(m_IDPermission);
					}
					else
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Permission");
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
			set 
			{
				try
				{
					if (this.CanChange(true))
					{
						if(value != null)
						{
							// Same Root rule as AleaRole: only the permission's ID is stored.
							if(this.Root == value.Root)
                                this.m_IDPermission = value.Identification(); 
							else
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
						}
						else 
							throw new DWCoreEmptyArgumentException("Permission");

						this.SetChanged();
					}
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}			
			}
		}


        /// <summary>
        /// Returns the main AleaRegisterredRolePermissions collection.
        /// </summary>
        [DispId(118300)]
        [Description("Returns the main AleaRegisterredRolePermissions collection.")]
        public AleaRegisterredRolePermissions AleaRegisterredRolePermissions
        {
            get
            {
                try
                {
                    // Built once, and only for an object with an ID; it filters child rows on
                    // IDRolePerm with this object's upper-case Guid.
                    if (this.m_RegisterredRolePermissions == null && this.Identification() != Guid.Empty)
                    {
                        this.m_RegisterredRolePermissions = Root.Factory.CreateAleaRegisterredRolePermissions(this, this.IsReadOnly);
                        this.m_RegisterredRolePermissions.Init(WC_PREFIX + "IDRolePerm='" + this.Identification().ToString().ToUpper() + "'");
                    }
                    return m_RegisterredRolePermissions;
                }
                catch (Exception e){throw new COMTreeException(e);}
            }
        }
		#endregion
		#endregion
		#endregion

	}

}
