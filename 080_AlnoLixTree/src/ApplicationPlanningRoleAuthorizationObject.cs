/*
 * Data object linking a planning role to an authorization object, stored as three Guids: its own
 * ID, IDRole and IDAuthorizationObject. RefreshMember and UpdateMember move these between the
 * fields and a DataRow or row array, using the MEMBER_ column names that DataMembers also lists.
 * The two object properties resolve their ID through the root cache and otherwise load a
 * collection filtered by that ID. Their setters accept only non-null objects from the same root.
 * Lazy loading is off, and UpdateWithChildCollections writes only this object.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
    /// <summary>
    /// ApplicationPlanningRoleAuthorizationObject object is stored in ModelRoleAuthorizationObjects collection .
    /// </summary>
    public class ApplicationPlanningRoleAuthorizationObject : DataObjectBase
    {
        #region Member Variable
        internal const string CLASSNAME = "ApplicationPlanningRoleAuthorizationObject";
        internal const string OBJECT_TYPE = "ModelRoleAuthorizationObject";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDROLE = "IDRole";
        internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
        #endregion
        #region Getter Properties For Class Columns
        public static string Property_ID { get { return MEMBER_ID; } }
        public static string Property_IDRole { get { return MEMBER_IDROLE; } }
        public static string Property_IDAuthorizationObject { get { return MEMBER_IDAUTHORIZATIONOBJECT; } }
        #endregion
        #region Data members
        /// <summary>
        /// Column list shared with RefreshMember and UpdateMember; adding a field means updating
        /// all three.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection
            {
                MEMBER_ID
                ,MEMBER_IDROLE
                ,MEMBER_IDAUTHORIZATIONOBJECT
            };
        }
        #endregion
        #region Variable members
        private System.Guid m_ID;
        private System.Guid m_IDRole;
        private System.Guid m_IDAuthorizationObject;
        #endregion
        #region Constructor/Finalize
        protected internal ApplicationPlanningRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        #endregion
        /// <summary>
        /// Member ID holds the objects ID
        /// </summary>
        public override Guid Identification()
        {
            return m_ID;
        }
        internal override void Identification(Guid ID)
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
        /// <summary>
        /// You should call RefreshCollections() everytime after changes in the internal data structure have been made, such as
        /// Identification() has changed, MemberCollection() was modified, ...
        /// </summary>
        protected override void RefreshCollections()
        {
            if (ID == System.Guid.Empty)
            {
            }
        }
        protected override bool MakeNameUnique()
        {
            return false;
        }
        protected internal override void Clear()
        {
            // The ID stays; only the two links are cleared back to Guid.Empty.
            base.Clear();
            m_IDRole = System.Guid.Empty;
            m_IDAuthorizationObject = System.Guid.Empty;
        }
        internal override bool SupportLazyLoading()
        {
            return false;
        }
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            // Each column is turned into text before DWConvertion.ToGuid parses it.
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
            m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
        }
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // dt must contain every MEMBER_ column, since IndexOf returns -1 for a missing one and
            // indexing arr with -1 throws.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
            arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
        }
        protected override void UpdateMemberFinished()
        {			
		}
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            // With SupportLazyLoading false there is nothing deferred; the discard just evaluates
            // IsValid.
            _ = this.IsValid;
        }
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Writes only when the object is valid and either checked out or new, and returns
            // false if Update fails. Every other case returns true without writing. The recursive
            // flag has no effect here.
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!this.Update(throwException))
                    {
                        return false;
                    }
                }

            }

            return true;
        }
        #region Getter Properties
        public System.Guid ID { get { return m_ID; } }
        /// <summary>
        /// Reading the owner first runs OnAccess.
        /// </summary>
        public new ApplicationPlanningRoleAuthorizationObjects Parent { get { OnAccess(); return (ApplicationPlanningRoleAuthorizationObjects)m_Parent; } }
        /// <summary>
        /// Returns the History object for the ModelRoleAuthorizationObject.
        /// </summary>
        public ApplicationPlanningRoleAuthorizationObjectHistories History
        {
            get
            {
                // A new history collection for this object is requested from the factory on each
                // read.
                return this.Root().Factory.CreateApplicationPlanningRoleAuthorizationObjectHistories(this.Root(), this);
            }
        }
        #endregion
        #region Setter/Getter Properties
        public System.Guid ApplicationPlanningRoleID
        {
            get { return m_IDRole; }
            // Sets the link directly, with no CanChange check and no SetChanged call.
            internal set
            {
                m_IDRole = value;
            }
        }
        /// <summary>
        /// Returns/sets the m_Role.
        /// </summary>
        public ApplicationPlanningRole ApplicationPlanningRole
        {
            get
            {
                // An empty role ID throws EmptyMemberPropertyException instead of returning null.
                if (m_IDRole != System.Guid.Empty)
                {
                    // A cached object with that ID is returned only if it is an
                    // ApplicationPlanningRole. Otherwise a role collection with the same read-only
                    // flag is filtered on the upper-case ID text and indexed by the ID.
                    ITreeBase obj = this.Root().Cache.GetObject(m_IDRole);
                    if (obj is ApplicationPlanningRole)
                    {
                        return (ApplicationPlanningRole)obj;
                    }

                    ApplicationPlanningRoles coll = this.Root().Factory.CreateApplicationPlanningRoles(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + this.m_IDRole.ToString().ToUpper() + "'");
                    return coll[m_IDRole];
                }

                throw new EmptyMemberPropertyException(ObjectType(),
                    Identification(), "ApplicationPlanningRole");
            }
            set
            {
                // OnAccess runs only when the root permits setters to refresh. If CanChange(true)
                // refuses, nothing is stored and no error is raised.
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    // A null value throws DWCoreEmptyArgumentException, and a role from another
                    // root throws InconsistentMemberPropertyException carrying both CosID values.
                    // Only a same-root role is stored and marked changed.
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDRole = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(
                                InconsistentMemberPropertyException.Property.Root,
                                ObjectType(), this.Root().CosID, value.Root().CosID);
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
        /// Returns the related AuthorizationObject
        /// </summary>
        public System.Guid AuthorizationObjectID
        {
            get
            {
                return m_IDAuthorizationObject;
            }
            // Internal callers can set the ID without the change tracking that the
            // AuthorizationObject setter performs.
            internal set
            {
                m_IDAuthorizationObject = value;
            }
        }
        /// <summary>
        /// Returns/sets the m_AuthorizationObject.
        /// </summary>
        public AuthorizationObject AuthorizationObject
        {
            get
            {
                // Same lookup order as for the role: first a cache hit of the right type, then a
                // filtered AuthorizationObjects collection. An empty ID throws.
                if (m_IDAuthorizationObject != System.Guid.Empty)
                {
                    ITreeBase obj = this.Root().Cache.GetObject(m_IDAuthorizationObject);
                    if (obj is AuthorizationObject)
                    {
                        return (AuthorizationObject)obj;
                    }

                    AuthorizationObjects coll = this.Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + this.m_IDAuthorizationObject.ToString().ToUpper() + "'");
                    return coll[m_IDAuthorizationObject];
                }

                throw new EmptyMemberPropertyException(ObjectType(),
                    Identification(), "AuthorizationObject");
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    // Same checks as the role setter: null and cross-root values throw before
                    // SetChanged.
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDAuthorizationObject = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(
                                InconsistentMemberPropertyException.Property.Root,
                                ObjectType(), this.Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("AuthorizationObject");
                    }
                    SetChanged();
                }
            }
        }
        #endregion
    }
}
