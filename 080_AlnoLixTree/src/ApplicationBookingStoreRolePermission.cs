/*
 * Maps one stored record with three Guid columns, its own ID, a role ID and a permission ID, onto
 * a data object. RefreshMember copies a DataRow into the fields, and UpdateMember writes them back
 * into a row array by column position. The role and permission properties resolve their IDs
 * through the root cache or else a collection filtered on that ID. Their setters accept only
 * objects from the same root and then mark this object changed. A lazily created child collection
 * of registered role permissions is refreshed, unloaded and saved together with this object.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using System.Xml.Serialization;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Transaction;
using AlnoLix.ServerAPI.Database.ORMapper;
using AlnoLix.ServerAPI.Configuration;
using AlnoLix.ServerAPI.Users;


namespace AlnoLix.Tree
{
    public class ApplicationBookingStoreRolePermission : DataObjectBase
    {
        internal const String CLASSNAME = "ApplicationBookingStoreRolePermission";
        /// <summary>
        /// ObjectType and ObjectName report this value, not CLASSNAME.
        /// </summary>
        internal const String OBJECT_TYPE = "ProjectOrModelRolePermission";
        internal const Boolean OBJECTGROUP_SSO = false;

        /// <summary>
        /// These column names are shared by DataMembers, RefreshMember and UpdateMember. Each must
        /// exist in the row, since RefreshMember indexes the DataRow by these names and a missing
        /// column makes that indexer throw.
        /// </summary>
        internal const String MEMBER_ID = "ID";
        internal const String MEMBER_IDROLE = "IDRole";
        internal const String MEMBER_IDPERMISSION = "IDPermission";

        private System.Guid m_ID;
        private System.Guid m_IDRole;
        private System.Guid m_IDPermission;

        //Collections
        private ApplicationBookingStoreRegisterredRolePermissions m_RegisterredRolePermissions;

        public static String Property_ID
        {
            get { return MEMBER_ID; }
        }
        public static String Property_IDRole
        {
            get { return MEMBER_IDROLE; }
        }
        public static String Property_IDPermission
        {
            get { return MEMBER_IDPERMISSION; }
        }
        internal override StringCollection DataMembers()
        {
            // Lists the three columns named by the constants. A new column would also have to be
            // read in RefreshMember and written in UpdateMember.
            return new StringCollection {MEMBER_ID, MEMBER_IDROLE, MEMBER_IDPERMISSION};
        }
        protected internal ApplicationBookingStoreRolePermission(DataCollectionBase Parent,
                                                                    Boolean ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        /// <summary>
        /// Returns the unique identification.
        /// </summary>
        /// <returns>AppClassUUID as Guid</returns>
        public override Guid Identification()
        {
            return m_ID;
        }
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }
        internal override String IdentificationColumn()
        {
            return MEMBER_ID;
        }

        internal override Boolean IsSsoMember()
        {
            return OBJECTGROUP_SSO;
        }
        internal override Boolean MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// Returns the name of the object if implemented.
        /// </summary>
        /// <returns>ObjectName or AppClassType</returns>
        public override string IdentificationName()
        {
            return String.Empty;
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
            // An object without an ID has nothing stored to reload. A child collection that was
            // never loaded stays null rather than being created here.
            if (ID == Guid.Empty)
            {
                return;
            }
            if (m_RegisterredRolePermissions != null)
            {
                m_RegisterredRolePermissions.ForceRefresh();
            }
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        protected internal override void Clear()
        {
            // The ID is left to the base class. Only the role and permission references and the
            // child collection are reset here, so the collection is rebuilt on its next access.
            base.Clear();
            m_IDRole = Guid.Empty;
            m_IDPermission = Guid.Empty;
            m_RegisterredRolePermissions = null;
        }

        /// <summary>
        /// Nothing of this object's own is loaded lazily, which is why LoadLazy below does no work.
        /// Only the child collection is created on demand.
        /// </summary>
        internal override bool SupportLazyLoading()
        {
            return false;
        }
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
            m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
        }

        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Each slot is found by looking up the column name, so the array follows the table's
            // column order regardless of the order of these lines.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
            arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
        }

        protected override void UpdateMemberFinished()
        {
        }

        protected override void LoadLazy(DataRow dr, Boolean refresh)
        {
            if (IsValid)
            { //Force loading data from DB
            }
        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            // Only a recursive unload reaches the child collection, because this object's three
            // fields are always kept.
            if (recursive)
            {
                if (m_RegisterredRolePermissions != null)
                {
                    m_RegisterredRolePermissions.UnloadLazyProperties(true);
                }
            }
        }

        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // An invalid object is skipped and counts as success. A checked-out or new object
            // saves itself first, and a failed save returns false before any child is written in
            // this call.
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
                // The child collection is saved only if it was ever created, and its first failure
                // is passed up as false.
                if (m_RegisterredRolePermissions != null)
                {
                    if (
                        !m_RegisterredRolePermissions.UpdateChilds(
                            recursive, throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Gets the globally unique identifier (UUID for database) of the member **ID** of AppClass ApplicationBookingStoreRolePermission.
        /// </summary>
        public Guid ID
        {
            get
            {
                return m_ID;
            }
        }


        public ApplicationBookingStoreRolePermissions Parent
        {
            get
            {
                OnAccess();
                return (ApplicationBookingStoreRolePermissions)m_Parent;
            }
        }


        public ApplicationBookingStoreRolePermissionHistories History
        {
            get
            {
                // Calls the factory on each read; no field here keeps the resulting history
                // collection.
                return Root().Factory.CreateApplicationBookingStoreRolePermissionHistories(Root(), this);
            }
        }


        /// <summary>
        /// Gets/sets the globally unique identifier (UUID for database) of the member **IDRole** of AppClass ApplicationBookingStoreRolePermission.
        /// </summary>
        public Guid ApplicationBookingStoreRoleID
        {
            get
            {
                return m_IDRole;
            }
            internal set
            {
                m_IDRole = value;
            }
        }
        /// <summary>
        /// This property represents a member of type ApplicationBookingStoreRole. Loading of data is lazy.
        /// </summary> 
        public ApplicationBookingStoreRole ApplicationBookingStoreRole
        {
            get
            {
                // An empty role ID throws an EmptyMemberPropertyException instead of returning
                // null.
                if (m_IDRole != Guid.Empty)
                {
                    // A cached role avoids a database load. A cached object of another type falls
                    // through to the query below.
                    ITreeBase treeBase = Root().Cache.GetObject(m_IDRole);
                    if (treeBase is ApplicationBookingStoreRole)
                    {
                        return (ApplicationBookingStoreRole)treeBase;
                    }
                    else
                    {
                        ApplicationBookingStoreRoles objCol = Root().Factory.CreateApplicationBookingStoreRoles(null,
                                                                                                      IsReadOnly);
                        // Loads only the role whose ID column equals the uppercased Guid text. The
                        // collection's Guid indexer then returns that role from the loaded set.
                        objCol.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
                        return objCol[m_IDRole];
                    }
                }
                else
                {
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ApplicationBookingStoreRole");
                }
            }
            set
            {
                // OnAccess runs first only when the root allows setters to refresh the member.
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                // When CanChange returns false, the assignment is ignored without error and
                // nothing is marked changed.
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        // Only the ID is stored, and the getter resolves it in this object's root.
                        // So a role from another root is rejected, and the exception carries both
                        // roots' CosID values.
                        if (ReferenceEquals(Root(), value.Root()))
                        {
                            m_IDRole = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("ApplicationBookingStoreRole");
                    }
                    // SetChanged is reached only after a successful assignment, since both failure
                    // paths throw.
                    SetChanged();
                }
            }
        }
        /// <summary>
        /// Gets/sets the globally unique identifier (UUID for database) of the member **IDPermission** of AppClass ApplicationBookingStoreRolePermission.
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
        /// <summary>
        /// This property represents a member of type Permission. Loading of data is lazy.
        /// </summary> 
        public Permission Permission
        {
            get
            {
                // Resolves the ID the same way as ApplicationBookingStoreRole: an empty ID throws,
                // otherwise the cache is tried and then a Permissions collection filtered on the
                // uppercased ID.
                if (m_IDPermission != Guid.Empty)
                {
                    ITreeBase treeBase = Root().Cache.GetObject(m_IDPermission);
                    if (treeBase is Permission)
                    {
                        return (Permission)treeBase;
                    }
                    else
                    {
                        Permissions objCol = Root().Factory.CreatePermissions(null,
                                                                                                      IsReadOnly);
                        objCol.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
                        return objCol[m_IDPermission];
                    }
                }
                else
                {
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Permission");
                }
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    // Uses the same rules as the role setter: null throws, an object from another
                    // root throws, and otherwise the permission ID is stored and the object is
                    // marked changed.
                    if (value != null)
                    {
                        if (ReferenceEquals(Root(), value.Root()))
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
        }
        /// <summary>
        /// This property represents a collection of AppClass ApplicationBookingStoreRegisterredRolePermission. Loading of data is lazy.
        /// </summary>
        public ApplicationBookingStoreRegisterredRolePermissions ApplicationBookingStoreRoleRegisterredRolePermissions
        {
            get
            {
                //LAZY
                if (m_RegisterredRolePermissions == null && Identification() != Guid.Empty)
                {
                    m_RegisterredRolePermissions = Root().Factory.CreateApplicationBookingStoreRegisterredRolePermissions(this, IsReadOnly);
                    // Filters children whose IDRolePerm equals this object's uppercased ID. The
                    // second argument is false while this object is still new.
                    m_RegisterredRolePermissions.Init(DataObjectBase.WC_PREFIX + "IDRolePerm='" +
                                       Identification().ToString().ToUpper() + "'", !this.IsNew);
                }
                return m_RegisterredRolePermissions;
            }
        }
    }
}
