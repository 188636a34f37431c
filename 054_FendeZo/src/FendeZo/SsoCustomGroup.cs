/*
 * Represents one single-sign-on custom group as a data object. RefreshMember reads its scalar
 * fields from a DataRow and UpdateMember writes them back, both using the MEMBER_ constants as
 * column names. Property getters call OnAccess before returning a field. Setters change a field
 * only when CanChange(true) returns true, and then call SetChanged. Three child collections
 * (manual groups, roles and property values) are created by their getters on first read, and only
 * once the group has a non-empty Guid; refresh, save and clear touch them only if they already
 * exist.
 */
using System;
using System.Xml;
using System.Runtime.InteropServices;
using System.Data;
using AlnoLix.Tools;

namespace FendeZo
{
    #region SsoCustomGroup

    /// <summary>
    /// Definition of a sso wide Group, Placeholder for a custom-group
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [System.ComponentModel.Description("Definition of a sso wide Group, Placeholder for a custom-group")]
    [GuidAttribute("0887e852-e7c4-4d55-82dd-68c8b3baa067")]
    [ComVisibleAttribute(true)]
    public class SsoCustomGroup : DataObjectBase
    {
        /// <summary>
        /// Object type name; SsoCustomGroups.ObjectType returns it too, and the history collection
        /// passes it to the history query.
        /// </summary>
        internal const string OBJECT_TYPE = "SsoCustomGroup";
        internal const bool OBJECTGROUP_SSO = true;

        /// <summary>
        /// Column names shared by RefreshMember and UpdateMember, so renaming one changes the
        /// column that is both read and written.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_SSOTYPE = "SSOType";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_ORIGINAL = "Original";
        internal const string MEMBER_IDENTIFIER = "Identifier";
        internal const string MEMBER_ACCOUNTDISABLED = "AccountDisabled";
        internal const string MEMBER_VALIDITY = "Validity";
        /// <summary>
        /// These defaults match the ones Clear restores: an empty Guid for SSOType, empty strings
        /// for Name and Identifier, and null for the optional Description, Original and Validity.
        /// </summary>
        private Guid m_ID;
        private Guid m_SSOType = new Guid();
        private string m_Name = string.Empty;
        private string m_Description = null;
        private string m_Original = null;
        private string m_Identifier = string.Empty;
        private bool m_AccountDisabled = false;
        private string m_Validity = null;
        /// <summary>
        /// Child collections stay null until their getters create them. The refresh, update and
        /// clear paths skip any collection still in that state.
        /// </summary>
        private SsoCustomGroupManualGroups m_SsoCustomGroupManualGroups = null;
        private SsoCustomGroupRoles m_SsoCustomGroupRoles = null;
        private SsoCustomGroupPropertyValues m_SsoCustomGroupPropertyValues = null;

        protected internal SsoCustomGroup(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        #region NON COM - methods
        [ComVisible(false)]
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

        #endregion

        #region Generic impl. for interface CollisionMember

        [ComVisible(false)]
        public override string IdentificationName()
        {
            // OnAccess runs first, as in the property getters, before Name is reported as the
            // identifying name.
            this.OnAccess();
            return m_Name;
        }

        #endregion

        #region Generic impl. for interface DataObjectBase

        [ComVisible(false)]
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

        [ComVisible(false)]
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }

       
        protected override void RefreshCollections()
        {
            // ID and Guid.Empty.ToString() use the same format, so an unsaved group with an empty
            // Guid returns here without refreshing any child. Otherwise only collections that were
            // already created are forced to refresh; the others are left for their getters to
            // create.
            string strID = this.ID;
            Guid zeroID = Guid.Empty;
            if (strID == zeroID.ToString()) // no need for checking collections as the document is new
                return;
            if (m_SsoCustomGroupManualGroups != null)
            {
                m_SsoCustomGroupManualGroups.ForceRefresh();
            }
            if (m_SsoCustomGroupRoles != null)
            {
                m_SsoCustomGroupRoles.ForceRefresh();
            }
            if (m_SsoCustomGroupPropertyValues != null)
            {
                m_SsoCustomGroupPropertyValues.ForceRefresh();
            }
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        /*****************************************************************
		 * 
		 * Method Clear
		 *
		 */
        protected internal override void Clear()
        {
            // Resets each field to its declared default and drops the child collections, so the
            // next read of any of them creates and initialises a new one. This override does not
            // touch m_ID.
            base.Clear();
            m_SSOType = new Guid();
            m_Name = string.Empty;
            m_Description = null;
            m_Original = null;
            m_Identifier = string.Empty;
            m_AccountDisabled = false;
            m_Validity = null;
            if (m_SsoCustomGroupManualGroups != null)
            {
                m_SsoCustomGroupManualGroups = null;
            }
            if (m_SsoCustomGroupRoles != null)
            {
                m_SsoCustomGroupRoles = null;
            }
            if (m_SsoCustomGroupPropertyValues != null)
            {
                m_SsoCustomGroupPropertyValues = null;
            }
        }

        /*****************************************************************
		 * 
		 * Method RefreshMember
		 *
		 */
        internal override void RefreshMember(DataRow dr)
        {
            // ID and SSOType go through DWConvertion.ToGuid and AccountDisabled through
            // DWConvertion.ToBoolean. Name and Identifier are cast directly, so a DBNull in either
            // makes the cast throw. Description, Original and Validity turn DBNull into null.
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_SSOType = DWConvertion.ToGuid(dr[MEMBER_SSOTYPE].ToString());
            m_Name = (string)dr[MEMBER_NAME];
            if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
            {
                m_Description = (string)dr[MEMBER_DESCRIPTION];
            }
            else
            {
                m_Description = null;
            }
            if (!(dr[MEMBER_ORIGINAL] is System.DBNull))
            {
                m_Original = (string)dr[MEMBER_ORIGINAL];
            }
            else
            {
                m_Original = null;
            }
            m_Identifier = (string)dr[MEMBER_IDENTIFIER];
            m_AccountDisabled = DWConvertion.ToBoolean(dr[MEMBER_ACCOUNTDISABLED]);
            if (!(dr[MEMBER_VALIDITY] is System.DBNull))
            {
                m_Validity = (string)dr[MEMBER_VALIDITY];
            }
            else
            {
                m_Validity = null;
            }
        }

        /*****************************************************************
		 * 
		 * Method UpdateMember
		 *
		 */
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Lazy properties are loaded before writing, so the array is filled from complete
            // state.
            if(!LazyLoaded())
            {
                LoadLazyProperties(true);
            }
            // Each value goes into the slot whose index matches its column in dt, so the column
            // order of the table does not matter. Null strings stay null in the array.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_SSOTYPE)] = m_SSOType;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(MEMBER_ORIGINAL)] = m_Original;
            arr[dt.Columns.IndexOf(MEMBER_IDENTIFIER)] = m_Identifier;
            arr[dt.Columns.IndexOf(MEMBER_ACCOUNTDISABLED)] = m_AccountDisabled;
            arr[dt.Columns.IndexOf(MEMBER_VALIDITY)] = m_Validity;
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (!this.IsValid)
            {
                return;
            }
        }
        #endregion

        #region Implementation of DataObjectBase

        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // An invalid group returns true without saving anything. A valid one saves itself only
            // if checked out or new, then its property values, then its manual groups (only when
            // recursive is set), then its roles. The first false stops the chain, leaving the
            // later collections unsaved.
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
                if (m_SsoCustomGroupPropertyValues != null)
                {
                    if (m_SsoCustomGroupPropertyValues.UpdateChilds(recursive, throwException) == false)
                    {
                        return false;
                    }
                }
                if (recursive)
                {
                    if (m_SsoCustomGroupManualGroups != null)
                    {
                        if (m_SsoCustomGroupManualGroups.UpdateChilds(recursive, throwException) == false)
                        {
                            return false;
                        }
                    }
                }
                if (m_SsoCustomGroupRoles != null)
                {
                    if (m_SsoCustomGroupRoles.UpdateChilds(recursive, throwException) == false)
                    {
                        return false;
                    }
                }
            }
            return true;
        }


        #endregion

        #region COM Members

        /// <summary>
        /// read-only ID of the data object
        /// </summary>
        [DispId(50000)]
        [System.ComponentModel.Description("read-only ID of the data object")]
        public string ID
        {
            get
            {
                return m_ID.ToString();
            }
        }

        #region Parent -------------------------------

        /// <summary>
        /// Returns the parent object.
        /// </summary>
        [DispId(50001)]
        [System.ComponentModel.Description("Returns the parent object.")]
        public SsoCustomGroups Parent
        {
            get
            {
                OnAccess();
                // The parent is cast to SsoCustomGroups, so any other parent type makes this throw
                // InvalidCastException.
                return (SsoCustomGroups)m_Parent;
            }
        }
        #endregion

        #endregion

        #region History
        /// <summary>
        /// return the SsoCustomGroupHistories collection
        /// </summary>
        [DispId(50002)]
        [System.ComponentModel.Description("return the SsoCustomGroupHistories collection")]
        public SsoCustomGroupHistories History
        {
            get
            {
                try
                {
                    // Nothing is cached: each read builds a new history collection, and Init loads
                    // its entries through Root.Data. Repeated reads repeat the query.
                    SsoCustomGroupHistories obj = new SsoCustomGroupHistories(this.Root);
                    obj.Init(this);
                    return obj;
                }
                catch (Exception exp)
                {
                    throw new COMTreeException(exp);
                }
            }
        }
        #endregion   


        #region SSOType property
        [DispId(150)]
        [System.ComponentModel.Description("type of the custom SSO provider")]
        public string SSOType
        {
            get
            {
                OnAccess();
                return m_SSOType.ToString();
            }
            set
            {
                // CanChange(true) gates the write. A string that is not a valid Guid throws in the
                // constructor before the field or the changed flag is touched.
                if (CanChange(true))
                {
                    m_SSOType = new Guid( value);
                    SetChanged();
                }
            }
        }
        #endregion
		
        #region Name property
        [DispId(110)]
        [System.ComponentModel.Description("unique user name of sso custom goup")]
        public string Name
        {
            get
            {
                OnAccess();
                return m_Name;
            }
            set
            {
                // Every property below follows the same pattern: the field is written and
                // SetChanged called only when CanChange(true) returns true.
                if (CanChange(true))
                {
                    m_Name = value;
                    SetChanged();
                }
            }
        }
        #endregion

        #region Description property
        [DispId(120)]
        [System.ComponentModel.Description("Description of the registered windows Group ")]
        public string Description
        {
            get
            {
                OnAccess();
                return m_Description;
            }
            set
            {
                if (CanChange(true))
                {
                    m_Description = value;
                    SetChanged();
                }
            }
        }
        #endregion

        #region Original property
        [DispId(130)]
        [System.ComponentModel.Description("Original name of the custom group, delivered by the operating system")]
        public string Original
        {
            get
            {
                OnAccess();
                return m_Original;
            }
            set
            {
                if (CanChange(true))
                {
                    m_Original = value;
                    SetChanged();
                }
            }
        }
        #endregion

        #region Identifier property
        [DispId(140)]
        [System.ComponentModel.Description("String identifier delivered by the sso provider")]
        public string Identifier
        {
            get
            {
                OnAccess();
                return m_Identifier;
            }
            set
            {
                if (CanChange(true))
                {
                    m_Identifier = value;
                    SetChanged();
                }
            }
        }
        #endregion

        #region AccountDisabled property
        [DispId(160)]
        [System.ComponentModel.Description("If set to true, the account is disabled.")]
        public bool AccountDisabled
        {
            get
            {
                OnAccess();
                return m_AccountDisabled;
            }
            set
            {
                if (CanChange(true))
                {
                    m_AccountDisabled = value;
                    SetChanged();
                }
            }
        }
        #endregion

        #region Validity property
        [DispId(170)]
        [System.ComponentModel.Description("Contains Xml structure defining the validity of the object, otherwise null.")]
        public string Validity
        {
            get
            {
                OnAccess();
                return m_Validity;
            }
            set
            {
                if (CanChange(true))
                {
                    m_Validity = value;
                    SetChanged();
                }
            }
        }
        #endregion

        #region SsoCustomGroupManualGroups child collection -----------------------
        /// <summary>
        /// Returns the main SsoCustomGroupManualGroups collection.
        /// </summary>
        [DispId(113000)]
        [System.ComponentModel.Description("Returns the main SsoCustomGroupManualGroups collection.")]
        public SsoCustomGroupManualGroups SsoCustomGroupManualGroups
        {
            get
            {
                try
                {
                    // Created on first read, and only when the group has a non-empty Guid; for an
                    // unsaved group this returns null. The filter compares IDCustomGroup with the
                    // uppercased Guid, so an id of "ab12..." yields IDCustomGroup='AB12...'.
                    if (m_SsoCustomGroupManualGroups == null && this.Identification() != Guid.Empty)
                    {
                        m_SsoCustomGroupManualGroups = this.Root.Factory.CreateSsoCustomGroupManualGroups(this, IsReadOnly);
                        m_SsoCustomGroupManualGroups.Init(WC_PREFIX + "IDCustomGroup='" + this.Identification ().ToString().ToUpper()  + "'");
                    }

                    return m_SsoCustomGroupManualGroups;
                }
                catch (Exception exp)
                {
                    throw new COMTreeException(exp);
                }
            }
        }
        #endregion

        #region SsoCustomGroupRoles child collection -----------------------
        /// <summary>
        /// Returns the main SsoCustomGroupRoles collection.
        /// </summary>
        [DispId(114300)]
        [System.ComponentModel.Description("Returns the main SsoCustomGroupRoles collection.")]
        public SsoCustomGroupRoles SsoCustomGroupRoles
        {
            get
            {
                try
                {
                    // Same lazy pattern as the manual groups, but roles are filtered on the
                    // IDCombAuthObj column with the uppercased Guid.
                    if (m_SsoCustomGroupRoles == null && this.Identification() != Guid.Empty)
                    {
                        m_SsoCustomGroupRoles = this.Root.Factory.CreateSsoCustomGroupRoles(this, IsReadOnly);
                        m_SsoCustomGroupRoles.Init(WC_PREFIX + "IDCombAuthObj='" + this.Identification ().ToString().ToUpper()  + "'");
                    }

                    return m_SsoCustomGroupRoles;
                }
                catch (Exception exp)
                {
                    throw new COMTreeException(exp);
                }
            }
        }
        #endregion

        #region SsoCustomGroupPropertyValues
        /// <summary>
        /// Returns the main SsoCustomGroupPropertyValues collection.
        /// </summary>
        [DispId(114000)]
        [System.ComponentModel.Description("Returns the main SsoCustomGroupPropertyValues collection.")]
        public SsoCustomGroupPropertyValues SsoCustomGroupPropertyValues
        {
            get
            {
                try
                {
                    // Filtered on IDCombAuthObj like the roles. UpdateWithChildCollections saves
                    // this collection even when recursive is false.
                    if (m_SsoCustomGroupPropertyValues == null && this.Identification() != Guid.Empty)
                    {
                        m_SsoCustomGroupPropertyValues = this.Root.Factory.CreateSsoCustomGroupPropertyValues(this, IsReadOnly);
                        m_SsoCustomGroupPropertyValues.Init(WC_PREFIX + "IDCombAuthObj='" + this.Identification ().ToString().ToUpper()  + "'");
                    }

                    return m_SsoCustomGroupPropertyValues;
                }
                catch (Exception exp)
                {
                    throw new COMTreeException(exp);
                }
            }
        }
        #endregion


        #region ValidityObject Convinience attribute

        /// <summary>
        /// Get or set the validity object defineing the valid datetime range of the group
        /// </summary>
        [DispId(50010)]
        [System.ComponentModel.Description("Get or set the validity object defineing the valid datetime range of the group")]
        public ValidityDate ValidityObject
        {
            get
            {
                OnAccess();
                // Each read deserializes m_Validity into a new ValidityDate. Edits to the returned
                // object change nothing until it is assigned back through the setter.
                ValidityDate val = new ValidityDate();
                val.Deserialize(m_Validity);
                return val;
            }
            set 
            {
                if (CanChange(true))
                {
                    // Stores the serialized form of the given ValidityDate and marks the group
                    // changed, the same effect as setting Validity directly.
                    m_Validity = value.Serialize();
                    SetChanged();
                }
            }
        }
        #endregion

    }
    #endregion
}
