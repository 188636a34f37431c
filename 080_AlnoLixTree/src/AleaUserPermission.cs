/*
 * Maps one row of four GUID columns onto a tree object: its own ID, a permission, an authorization
 * object and a project or model. RefreshMember copies a data row into the private fields,
 * UpdateMember writes them back into a value array at the column positions looked up by name, and
 * Clear resets the three reference IDs. The Permission, AuthorizationObject and Alea properties
 * turn a stored ID into an object. Each first asks the root's cache, then builds an unparented
 * collection filtered on that ID and indexes it. Their setters store only the ID of a non-null
 * object from the same root, then mark the object changed.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
// ----------------------------------------------------------------------------

/// <summary>
/// Represents a user permission on a project or model.
/// </summary>
public class AleaUserPermission : DataObjectBase
{
	// -----------------------------------------------------------
	// --- C L A S S   I N F O R M A T I O N                     ---
	// -----------------------------------------------------------

	#region class information

    /// <summary>
    /// Identifies system specific information.
    /// </summary>
    internal const string CLASSNAME     = "AleaUserPermission";
    /// <summary>
    /// ObjectType and ObjectName both return this constant, so the instance type name and the
    /// static name always agree.
    /// </summary>
    internal const string OBJECT_TYPE   = "ProjectOrModelUserPermission";
    /// <summary>
    /// Because this is false, IsSsoMember returns false whether or not the object is read-only.
    /// </summary>
    internal const bool   OBJECTGROUP_SSO = false;

    /// <summary>
    /// These column names feed DataMembers, RefreshMember, UpdateMember and the static Property_
    /// accessors, so renaming a constant renames that column in every one of them.
    /// </summary>
    internal const string MEMBER_ID = "ID";
    internal const string MEMBER_IDPERMISSION = "IDPermission";
    internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
    internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";

    #endregion

	// --------------------------------------------------------
	// --- M e m b e r   a c c e s s                          ---
	// --------------------------------------------------------

	#region member access

    #region Member Property

    public static string Property_ID
    {
        get { return MEMBER_ID; }
    }
    public static string Property_IDPermission
    {
        get { return MEMBER_IDPERMISSION; }
    }
    public static string Property_IDAuthorizationObject
    {
        get { return MEMBER_IDAUTHORIZATIONOBJECT; }
    }
    public static string Property_IDProjectOrModel
    {
        get { return MEMBER_IDPROJECTORMODEL; }
    }

    #endregion

    /// <summary>
    /// Builds a fresh StringCollection on each call, in the order ID, IDPermission,
    /// IDAuthorizationObject, IDProjectOrModel, so a caller can change the result without touching
    /// other callers.
    /// </summary>
    internal override StringCollection DataMembers()
    {
        StringCollection dm = new StringCollection();
        dm.Add(MEMBER_ID);
        dm.Add(MEMBER_IDPERMISSION);
        dm.Add(MEMBER_IDAUTHORIZATIONOBJECT);
        dm.Add(MEMBER_IDPROJECTORMODEL);
        return dm;
    }

    #region ctor

    protected internal AleaUserPermission(DataCollectionBase Parent, bool ReadOnly)
        : base(Parent, ReadOnly)
	{
    }
    #endregion

    public override Guid Identification()
    {
        return m_ID;
    }

    /// <summary>
    /// Overwrites the key field directly, without CanChange or SetChanged.
    /// </summary>
    internal override void Identification(Guid ID)
    {
        this.m_ID = ID;
    }

    internal override string IdentificationColumn()
    {
        return MEMBER_ID;
    }

    internal override bool IsSsoMember()
    {
        return OBJECTGROUP_SSO && !IsReadOnly;
    }

    internal override bool MultipleParentType()
    {
        return true;
    }

    /// <summary>
    /// Returns an empty string because none of the four data members is a name column.
    /// </summary>
    public override string IdentificationName()
    {
        return string.Empty;
    }

    /// <summary>
    /// Return the object class type of the current instance.
    /// <remarks>Return the general class type name e.g. Application.</remarks>
    /// </summary>
    /// <returns></returns>
    public override string ObjectType()
    {
        return OBJECT_TYPE;
    }

    /// <summary>
    /// Return the object class name of this members.
    /// </summary>
    /// <returns></returns>
    public static string ObjectName()
    {
        return OBJECT_TYPE;
    }

    /// <summary>
    /// Refresh the internal collections.
    /// </summary>
    protected override void RefreshCollections()
    {
        if (this.ID != System.Guid.Empty)
        {
        }
    }

    /// <summary>
    /// Indicates whether unique names are forced for the current object.
    /// </summary>
    /// <returns>True, if the current object must have unique names.</returns>
    protected override bool MakeNameUnique()
    {
        return false;
    }

    /// <summary>
    /// Clear current member
    /// </summary>
    protected internal override void Clear()
    {
        // The base is cleared first, then the three reference IDs go back to Guid.Empty; m_ID is
        // not reset here.
        base.Clear();
        m_IDPermission = System.Guid.Empty;
        m_IDAuthorizationObject = System.Guid.Empty;
        m_IDProjectOrModel = System.Guid.Empty;
    }

    internal override bool SupportLazyLoading()
    {
        return false;
    }

    internal override void RefreshMember(System.Data.DataRow dr)
    {
        // Every column passes through ToString and DWConvertion.ToGuid with no DBNull branch, so
        // the result for a null column depends entirely on DWConvertion.ToGuid.
        this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
        m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
        m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
        m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
    }

    protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
    {
        // Each value goes to the index DataColumnCollection.IndexOf reports for its name; IndexOf
        // returns -1 for a missing column, and writing to arr[-1] throws IndexOutOfRangeException.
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
        // If new, there is nothing to load yet
            if (!IsValid) return;

    }

    #endregion

    #region access / callback methods to be called by derived classes

    protected override void FreeUnchangedLazyProperties(bool recursive)
	{
	}

    #endregion

    #region post update methods

    /// <summary>
    /// Saves only an object that is valid and either checked out or new; recursive is not used. It
    /// returns false only when Update fails, so an invalid or unchanged object yields true without
    /// saving.
    /// </summary>
    internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
    {
        if (this.IsValid)
        {
            if (this.IsCheckedout || this.IsNew)
            {
                if (!this.Update(throwException))
                {
                    return false;
                }
            }
        }

        return true;
    }
    #endregion

	// ----------------------------------------------
	// --- M e m b e r   A c c e s s                ---
	// ----------------------------------------------

	#region Member Access
		public System.Guid ID
        {
			get
            {
                return this.m_ID;
			}
		}

        public new AleaUserPermissions Parent
        {
            get
            {
                // OnAccess runs before m_Parent is cast; a parent of another collection type makes
                // the cast throw InvalidCastException, while a null parent comes back as null.
                this.OnAccess();
                return (AleaUserPermissions)(this.m_Parent);
            }

        }
        public AleaUserPermissionHistories History
        {
            get
            {
				// Nothing is stored in this object: each read asks the root's factory again,
				// passing the root and this permission.
				return Root().Factory.CreateAleaUserPermissionHistories(Root(), this);
            }
        }

        /// <summary>
        /// The internal setter writes the raw ID without CanChange or SetChanged, unlike the
        /// Permission setter.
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
        /// Lookup order is cache first, then database; an empty ID throws
        /// EmptyMemberPropertyException instead of returning null.
        /// </summary>
        public AlnoLix.Tree.Permission  Permission
        {
            get
            {
                	if(this.m_IDPermission != System.Guid.Empty)
                	{
		                ITreeBase obj = Root().Cache.GetObject(m_IDPermission);
		                // The type test makes a cached object of another kind with the same GUID
		                // fall through to the database query instead of being returned.
		                if (obj is Permission)
		                {
		                    return (Permission)obj;
		                }
		
		                Permissions childcol = Root().Factory.CreatePermissions(null, this.IsReadOnly); //not parentrelated
		                // The filter is WC_PREFIX followed by ID='<GUID>' with the GUID in
		                // upper-case hex. Guid.ToString gives lower-case hex, for example 0a1b...
		                // becomes 0A1B....
		                childcol.Init("" + WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
		                // What comes back when no row matches is decided by the Permissions
		                // indexer.
		                return childcol[m_IDPermission];
                	}
               		else
                	{
						throw new  EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Permission");
                	}
            }
            set
            {
                // When CanChange is false the whole block is skipped silently: no exception, even
                // for a null value, and no SetChanged.
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {

                    if (value != null)
                    {
                        // Mixing objects from two roots throws InconsistentMemberPropertyException
                        // carrying both roots' CosID values.
                        if (this.Root() == value.Root())
                        {
                            m_IDPermission = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
                                                            this.ObjectType(), this.Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException ("Permission");
                    }

			        // SetChanged runs only after the new ID has been stored; both exception paths
			        // leave the object unchanged.
			        this.SetChanged();
                }
            }
        }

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

        /// <summary>
        /// Same cache-then-query resolution as Permission, keyed on m_IDAuthorizationObject; an
        /// empty ID throws EmptyMemberPropertyException naming AuthorizationObject.
        /// </summary>
        public AlnoLix.Tree.AuthorizationObject  AuthorizationObject
        {
            get
            {
                	if(this.m_IDAuthorizationObject != System.Guid.Empty)
                	{
		                ITreeBase obj = Root().Cache.GetObject(m_IDAuthorizationObject);
		                if (obj is AuthorizationObject)
		                {
		                    return (AuthorizationObject)obj;
		                }
		
		                AuthorizationObjects childcol = Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly); //not parentrelated
		                childcol.Init("" + WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
		                return childcol[m_IDAuthorizationObject];
                	}
               		else
                	{
						throw new  EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
                	}
            }
            // Same rules as the Permission setter: silently ignored when CanChange is false, a
            // null value throws DWCoreEmptyArgumentException, and an object from a different root
            // throws.
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {

                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDAuthorizationObject = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
                                                            this.ObjectType(), this.Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException ("AuthorizationObject");
                    }

			        this.SetChanged();
                }
            }
        }

        /// <summary>
        /// AleaID exposes the IDProjectOrModel column; the property and column names differ.
        /// </summary>
        public System.Guid AleaID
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

        /// <summary>
        /// Resolves m_IDProjectOrModel to an Alea through the cache, then through an unparented
        /// Aleas collection; an empty ID throws.
        /// </summary>
        public AlnoLix.Tree.Alea   Alea
        {
            get
            {
                	if(this.m_IDProjectOrModel != System.Guid.Empty)
                	{
		                ITreeBase obj = Root().Cache.GetObject(m_IDProjectOrModel);
		                if (obj is Alea)
		                {
		                    return (Alea)obj;
		                }
		
		                Aleas childcol = Root().Factory.CreateAleas(null, this.IsReadOnly); //not parentrelated
		                childcol.Init("" + WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
		                return childcol[m_IDProjectOrModel];
                	}
               		else
                	{
						throw new  EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Alea");
                	}
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {

                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDProjectOrModel = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
                                                            this.ObjectType(), this.Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException ("Alea");
                    }

			        this.SetChanged();
                }
            }
        }



		#endregion

    // -------------------------------------------------------
	// private members
	// -------------------------------------------------------

	#region private members

	private System.Guid m_ID ;
	/// <summary>
	/// These three reference fields start as Guid.Empty, which the navigation getters treat as
	/// unset.
	/// </summary>
	private System.Guid m_IDPermission ;
	private System.Guid m_IDAuthorizationObject ;
	private System.Guid m_IDProjectOrModel ;
	#endregion
}
}
