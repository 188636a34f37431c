/*
 * Links an SSO role to a custom SSO group by storing two IDs, m_IDRole and m_IDCombAuthObj, next
 * to its own m_ID. RefreshMember reads all three from a data row, and UpdateMember writes them
 * back by column name. The SsoCustomGroup and SsoRole getters turn a stored ID into an object by
 * building a new collection through Root.Factory and initializing it with an ID filter. The
 * setters keep only the assigned object's identification, after checking that it lives under the
 * same Root. History builds a fresh history collection on every read.
 */
namespace FendeZo
{
    using AlnoLix.Tools;
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.InteropServices;

    [Description("Map of SSO role to authentication objects"), ClassInterface(ClassInterfaceType.AutoDual), Guid("23977650-d668-4f70-b05a-d02e6f2a71c5"), ComVisible(true)]
    public class SsoCustomGroupRole : DataObjectBase
    {
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
        internal const string MEMBER_IDROLE = "IDRole";
        /// <summary>
        /// The object type string differs from the class name; ObjectType and ObjectName both
        /// return it.
        /// </summary>
        internal const string OBJECT_TYPE = "SsoRoleAuthenticationObj";
        internal const bool OBJECTGROUP_SSO = true;
        private Guid m_ID = Guid.Empty;
        private Guid m_IDCombAuthObj = Guid.Empty;
        private Guid m_IDRole = Guid.Empty;

        protected internal SsoCustomGroupRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        protected internal override void Clear()
        {
            // Both references are reset but m_ID is kept, so the object keeps its identity.
            base.Clear();
            this.m_IDCombAuthObj = Guid.Empty;
            this.m_IDRole = Guid.Empty;
        }

        [ComVisible(false)]
        public override Guid Identification()
        {
            return this.m_ID;
        }

        [ComVisible(false)]
        public override string IdentificationName()
        {
            // This type has no name field, so identification by name yields an empty string.
            return string.Empty;
        }

        internal override string IdentificationColumn()
        {
            return "ID";
        }

        internal override void Identification(Guid ID)
        {
            this.m_ID = ID;
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "SsoRoleAuthenticationObj";
        }

        [ComVisible(false)]
        public static string ObjectName()
        {
            return "SsoRoleAuthenticationObj";
        }

        internal override bool IsSsoMember()
        {
            return true;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        protected override void RefreshCollections()
        {
            bool flag = this.ID == Guid.Empty.ToString();
        }

        internal override void RefreshMember(DataRow dr)
        {
            // Each column is read in string form and converted through DWConvertion.ToGuid.
            this.m_ID = DWConvertion.ToGuid(dr["ID"].ToString());
            this.m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"].ToString());
            this.m_IDRole = DWConvertion.ToGuid(dr["IDRole"].ToString());
        }

        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Lazy properties are loaded before the array is filled, so no field is written
            // unread.
            if (!base.LazyLoaded())
            {
                this.LoadLazyProperties(true);
            }
            arr[dt.Columns.IndexOf("ID")] = this.m_ID;
            arr[dt.Columns.IndexOf("IDCombAuthObj")] = this.m_IDCombAuthObj;
            // Empty references are written as Guid values rather than DBNull.
            arr[dt.Columns.IndexOf("IDRole")] = this.m_IDRole;
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            bool flag = this.IsValid;
        }

        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Returns false only when a valid object that is checked out or new fails its Update;
            // otherwise returns true, including for objects that are not valid.
            if (base.IsValid && ((base.IsCheckedout || base.IsNew) && !base.Update(throwException)))
            {
                return false;
            }
            return true;
        }

        public string ID
        {
            [DispId(0xc350), Description("read-only ID of the data object")]
            get
            {
                return this.m_ID.ToString();
            }
        }

        public SsoCustomGroupRoles Parent
        {
            [DispId(0xc351), Description("Returns the parent object.")]
            get
            {
                this.OnAccess();
                return (SsoCustomGroupRoles) this.m_Parent;
            }
        }

        public SsoCustomGroupRoleHistories History
        {
            [DispId(0xc352), Description("return the SsoCustomGroupRoleHistories collection")]
            get
            {
                try
                {
                    // The result is not cached: every read creates a new collection and
                    // initializes it with this object as parent.
                    SsoCustomGroupRoleHistories histories = new SsoCustomGroupRoleHistories(this.Root);
                    histories.Init(this);
                    return histories;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }

        public SsoCustomGroup SsoCustomGroup
        {
            [DispId(110), Description("Referenced ID of the authentication objects")]
            get
            {
                try
                {
                    // An unset reference throws instead of returning null; the exception leaves
                    // wrapped in COMTreeException.
                    if (this.m_IDCombAuthObj == Guid.Empty)
                    {
                        throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "SsoCustomGroup");
                    }
                    // A parentless collection carrying this object's read-only flag is filtered by
                    // the upper-cased ID. ItemByGuid then fetches the single member, or throws if
                    // the filter found none.
                    SsoCustomGroups groups = this.Root.Factory.CreateSsoCustomGroups(null, base.IsReadOnly);
                    groups.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDCombAuthObj.ToString().ToUpper() + "'");
                    return groups.ItemByGuid(this.m_IDCombAuthObj);
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
            set
            {
                try
                {
                    // When CanChange(true) is false, the setter does nothing and raises no error.
                    if (base.CanChange(true))
                    {
                        if (value != null)
                        {
                            // The referenced group must share this object's Root; the exception
                            // reports both CosIDs.
                            if (this.Root != value.Root)
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
                            }
                            // Only the identification is kept, so the getter later looks the group
                            // up again rather than returning the assigned instance.
                            this.m_IDCombAuthObj = value.Identification();
                        }
                        else
                        {
                            // Null cannot clear the reference; it throws, so an ID once set can
                            // only be replaced.
                            throw new DWCoreEmptyArgumentException("SsoCustomGroup");
                        }
                        // SetChanged runs only after a successful assignment, since both failure
                        // paths throw first.
                        this.SetChanged();
                    }
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }

        public SsoRole SsoRole
        {
            [Description("Referenced ID of the role"), DispId(120)]
            get
            {
                try
                {
                    if (this.m_IDRole == Guid.Empty)
                    {
                        throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "SsoRole");
                    }
                    // Same lookup as SsoCustomGroup, filtered on the role ID.
                    SsoRoles roles = this.Root.Factory.CreateSsoRoles(null, base.IsReadOnly);
                    roles.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDRole.ToString().ToUpper() + "'");
                    return roles.ItemByGuid(this.m_IDRole);
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
            set
            {
                try
                {
                    if (base.CanChange(true))
                    {
                        if (value != null)
                        {
                            if (this.Root != value.Root)
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
                            }
                            // As with SsoCustomGroup, null roles and roles from another Root
                            // throw, and only the identification is stored.
                            this.m_IDRole = value.Identification();
                        }
                        else
                        {
                            throw new DWCoreEmptyArgumentException("SsoRole");
                        }
                        this.SetChanged();
                    }
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }
    }
}
