using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// *** Auto generated class. Do not edit. ***
    /// </summary>
    public class VisualFrameworkRolePermission : DataObjectBase
    {
        internal const string CLASSNAME = "VisualFrameworkRolePermission";
        internal const string OBJECT_TYPE = "ProjectOrModelRolePermission";
        internal const bool OBJECTGROUP_SSO = false;

        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDROLE = "IDRole";
        internal const string MEMBER_IDPERMISSION = "IDPermission";

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_ID
        {
            get { return MEMBER_ID; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_IDRole
        {
            get { return MEMBER_IDROLE; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_IDPermission
        {
            get { return MEMBER_IDPERMISSION; }
        }



        #region Base Members
        internal override StringCollection DataMembers()
        {
            return new StringCollection()
            {MEMBER_ID, MEMBER_IDROLE, MEMBER_IDPERMISSION,
            };
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected internal VisualFrameworkRolePermission(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {

        }


        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public override Guid Identification()
        {
            return m_ID;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool IsSsoMember()
        {
            return OBJECTGROUP_SSO;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public override string IdentificationName()
        {
            return string.Empty;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void RefreshCollections()
        {
            if (ID.Equals(Guid.Empty))
            {
                // All data is read from the database, with exception of the ID.
                return;
            }

            // Collections
            if (m_RegisterredRolePermissions != null)
            {
                m_RegisterredRolePermissions.ForceRefresh();
            }
        } // of RefreshCollections() 

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override bool MakeNameUnique()
        {
            return false;
        }
        #endregion


        #region Local Members
        private Guid m_ID = Guid.Empty;
        private Guid m_IDRole = Guid.Empty;
        private Guid m_IDPermission = Guid.Empty;

        private VisualFrameworkRegisterredRolePermissions m_RegisterredRolePermissions = null;

        /// <summary>
        /// *** Auto generated method. Do not edit. ***
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();

            m_IDRole = Guid.Empty;
            m_IDPermission = Guid.Empty;

            // Own collections
            m_RegisterredRolePermissions = null;

        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool SupportLazyLoading()
        {
            return false;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
            m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
            arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void UpdateMemberFinished()
        {
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void LoadLazy(DataRow dr, bool refresh)
        {            
            if (!this.IsValid)
            {
            }
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (recursive)
            {
                if (m_RegisterredRolePermissions != null)
                    m_RegisterredRolePermissions.UnloadLazyProperties(true);
            }
           
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                        return false;

                }

                if (m_RegisterredRolePermissions != null)
                {
                    if (!m_RegisterredRolePermissions.UpdateChilds(recursive, throwException))
                        return false;
                }
            }
            return true;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkRolePermissionHistories History
        {
            get {
                return Root().Factory.CreateVisualFrameworkRolePermissionHistories(Root(), this);
            }
        }

        #endregion
        #region custom members
        #endregion

        #region Properties

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public Guid ID
        {
            get { return m_ID; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkRolePermissions Parent
        {
            get {
                OnAccess();
                return ((VisualFrameworkRolePermissions)m_Parent);
            }
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public Guid VisualFrameworkRoleID
        {
            get { return m_IDRole; }
            internal set { m_IDRole = value; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkRole VisualFrameworkRole
        {
            get {
                if (!m_IDRole.Equals(Guid.Empty))
                {
                    ITreeBase o = Root().Cache.GetObject(m_IDRole);
                    if (o is VisualFrameworkRole) return (VisualFrameworkRole)o;

                    VisualFrameworkRoles objectColl = Root().Factory.CreateVisualFrameworkRoles(null, IsReadOnly);
                    objectColl.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
                    return objectColl[m_IDRole];
                }
                else
                {
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "VisualFrameworkRole");
                }
            }
            set {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }

                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (object.ReferenceEquals(Root(), value.Root()))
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
                        throw new DWCoreEmptyArgumentException("VisualFrameworkRole");
                    }
                    SetChanged();
                }
            }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public Guid PermissionID
        {
            get { return m_IDPermission; }
            internal set { m_IDPermission = value; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public Permission Permission
        {
            get {
                if (!m_IDPermission.Equals(Guid.Empty))
                {
                    ITreeBase o = Root().Cache.GetObject(m_IDPermission);
                    if (o is Permission) return (Permission)o;

                    Permissions objectColl = Root().Factory.CreatePermissions(null, IsReadOnly);
                    objectColl.Init(WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
                    return objectColl[m_IDPermission];
                }
                else
                {
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Permission");
                }
            }
            set {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }

                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (object.ReferenceEquals(Root(), value.Root()))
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
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkRegisterredRolePermissions VisualFrameworkRoleRegisterredRolePermissions
        {
            get {
                if (m_RegisterredRolePermissions == null && !Identification().Equals(Guid.Empty))
                {
                    m_RegisterredRolePermissions = Root().Factory.CreateVisualFrameworkRegisterredRolePermissions(this, IsReadOnly);
                    m_RegisterredRolePermissions.Init(WC_PREFIX + "IDRolePerm='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_RegisterredRolePermissions;
            }
        }
        #endregion


    }
}
