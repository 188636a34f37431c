/*
 * Data object for one role setting row: an ID, the role and setting it links, and a string value.
 * RefreshMember fills the fields from a DataRow, and UpdateMember writes them back into a row
 * array by column name; both use the MEMBER_ constants that DataMembers also lists. The IDRole,
 * Setting and Value setters go through CanChange and SetChanged. Role and Setting resolve their
 * IDs first from the root cache, then by loading a filtered collection. Lazy loading is switched
 * off, so all fields arrive with the row.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// ApplicationBookingStoreRoleSetting object holds the value of a setting for a role.
    /// </summary>
    public class ApplicationBookingStoreRoleSetting : DataObjectBase
    {
        #region Member Variable
        internal const string CLASSNAME = "ApplicationBookingStoreRoleSetting";
        internal const string OBJECT_TYPE = "ProjectOrModelRoleSetting";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDROLE = "IDRole";
        internal const string MEMBER_IDSETTING = "IDSetting";
        internal const string MEMBER_VALUE = "Value";
        #endregion
        #region Getter Properties For Class Columns
        public static string Property_ID { get { return MEMBER_ID; } }
        public static string Property_IDRole { get { return MEMBER_IDROLE; } }
        public static string Property_IDSetting { get { return MEMBER_IDSETTING; } }
        public static string Property_Value { get { return MEMBER_VALUE; } }
        #endregion
        #region Data members
        /// <summary>
        /// Names the columns this object reads and writes; it must stay in step with RefreshMember
        /// and UpdateMember.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection
            {
                MEMBER_ID
                ,MEMBER_IDROLE
                ,MEMBER_IDSETTING
                ,MEMBER_VALUE
            };
        }
        #endregion
        #region Variable members
        private System.Guid m_ID;
        private System.Guid m_IDRole;
        private System.Guid m_IDSetting;
        private string m_Value;
        #endregion
        #region Constructor/Finalize
        protected internal ApplicationBookingStoreRoleSetting(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        #endregion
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
            base.Clear();
            // m_ID is not reset here, only the linked IDs and the value.
            m_IDRole = System.Guid.Empty;
            m_IDSetting = System.Guid.Empty;
            m_Value = null;
        }
        internal override bool SupportLazyLoading()
        {
            return false;
        }
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            // The ID columns are read as text before conversion.
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
            m_IDSetting = DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
            // A database null becomes a null string; any other value must be a string, or the cast
            // throws.
            if (dr[MEMBER_VALUE] is DBNull)
            {
                m_Value = null;
            }
            else
            {
                m_Value = (string)dr[MEMBER_VALUE];
            }
        }
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // IndexOf returns -1 for a column absent from dt, so every MEMBER_ column must exist
            // in the table.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
            arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
            arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
        }
        protected override void UpdateMemberFinished()
        {
        }
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            // SupportLazyLoading is false, so there is nothing to load; the discard only evaluates
            // the IsValid getter.
            _ = this.IsValid;
        }
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Only a valid object that is checked out or new is written; any other state counts as
            // success. The recursive flag is not used.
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
        /// OnAccess runs before the owning collection is returned.
        /// </summary>
        public new ApplicationBookingStoreRoleSettings Parent { get { OnAccess(); return (ApplicationBookingStoreRoleSettings)m_Parent; } }
        /// <summary>
        /// Returns the History object for the ProjectOrModelRoleSetting.
        /// </summary>
        public ApplicationBookingStoreRoleSettingHistories History
        {
            get
            {
                // Each read asks the factory for a fresh history collection with this object as
                // its parent.
                return this.Root().Factory.CreateApplicationBookingStoreRoleSettingHistories(this.Root(), this);
            }
        }
        #endregion
        #region Setter/Getter Properties
        public System.Guid IDRole
        {
            get
            {
                OnAccess();
                return m_IDRole;
            }
            set
            {
                // OnAccess runs in setters only when the root allows a setter to refresh the
                // member. The new value is kept only if CanChange(true) allows it; otherwise the
                // assignment is silently dropped.
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_IDRole = value;
                    SetChanged();
                }
            }
        }
        /// <summary>
        /// Returns the related role, or null when no role is set.
        /// </summary>
        public ApplicationBookingStoreRole Role
        {
            get
            {
                OnAccess();
                // An empty role ID gives null rather than an exception, unlike the Setting getter.
                if (m_IDRole != System.Guid.Empty)
                {
                    // The root cache is tried first. Only on a miss is a role collection built,
                    // with the same read-only flag and filtered on the upper-case ID text.
                    ITreeBase obj = this.Root().Cache.GetObject(m_IDRole);
                    if (obj is ApplicationBookingStoreRole)
                    {
                        return (ApplicationBookingStoreRole)obj;
                    }

                    ApplicationBookingStoreRoles coll = this.Root().Factory.CreateApplicationBookingStoreRoles(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + this.m_IDRole.ToString().ToUpper() + "'");
                    // What happens for a missing row depends on that collection's Guid indexer.
                    return coll[m_IDRole];
                }

                return null;
            }
        }
        public System.Guid SettingID
        {
            get { return m_IDSetting; }
            // The internal setter calls neither CanChange nor SetChanged.
            internal set
            {
                m_IDSetting = value;
            }
        }
        /// <summary>
        /// Returns/sets the related Setting.
        /// </summary>
        public Setting Setting
        {
            get
            {
                OnAccess();
                if (m_IDSetting != System.Guid.Empty)
                {
                    ITreeBase obj = this.Root().Cache.GetObject(m_IDSetting);
                    if (obj is Setting)
                    {
                        return (Setting)obj;
                    }

                    Settings coll = this.Root().Factory.CreateSettings(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + this.m_IDSetting.ToString().ToUpper() + "'");
                    return coll[m_IDSetting];
                }

                // An empty setting ID is an error here: EmptyMemberPropertyException names this
                // object and the Setting property.
                throw new EmptyMemberPropertyException(ObjectType(),
                    Identification(), "Setting");
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    // Null throws DWCoreEmptyArgumentException, and a setting from another root
                    // throws InconsistentMemberPropertyException with both CosID values.
                    // SetChanged runs only after a valid assignment.
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDSetting = value.Identification();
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
                        throw new DWCoreEmptyArgumentException("Setting");
                    }
                    SetChanged();
                }
            }
        }
        public string Value
        {
            get
            {
                OnAccess();
                return m_Value;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    // Null is accepted and stored as is.
                    m_Value = value;
                    SetChanged();
                }
            }
        }
        #endregion
    }
}
