/*
 * Represents one manual SSO group row, with six fields named by the MEMBER_ constants and six
 * child collections that are created on demand. RefreshMember copies a DataRow into the fields.
 * UpdateMember writes them back into a row array by column name, mapping DBNull and Guid.Empty
 * onto each other for the parent group ID. The field getters other than ID call OnAccess before
 * reading. Setters pass CanChange(true) and then call SetChanged, so the base class tracks the
 * edit. UpdateWithChildCollections saves the group itself and then its created child collections,
 * and stops at the first failure.
 */
using System;
using System.Data;
using AlnoLix.Tools.SSO;

namespace AlnoLix.Tree
{
    public class SsoManualGroup : DataObjectBase
    {
        /// <summary>
        /// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName() and ObjectType() return them.
        /// </summary>
        internal const string CLASSNAME = "SsoManualGroup";
        internal const string OBJECT_TYPE = "SsoManualGroup";

        internal const bool OBJECTGROUP_SSO = true;
        /// <summary>
        /// Column names: each field is read, written and listed in DataMembers under these names.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_IDPARENTMANUALGROUP = "IDParentManualGroup";
        internal const string MEMBER_ACCOUNTDISABLED = "AccountDisabled";
        internal const string MEMBER_VALIDITY = "Validity";

        #region Member Variables
        private Guid m_ID;
        private string m_Name = String.Empty;
        private string m_Description;
        private Guid m_IDParentManualGroup;
        private bool m_AccountDisabled;
        private string m_Validity;
        /// <summary>
        /// Child collections stay null until their getter runs with a non-empty ID, and Clear sets
        /// them back to null.
        /// </summary>
        private SsoManualGroups m_SsoManualGroups ;
        private SsoManualUserManualGroups m_SsoManualUserManualGroups ;
        private SsoCustomGroupManualGroups m_SsoCustomGroupManualGroups ;
        private SsoCustomUserManualGroups m_SsoCustomUserManualGroups ;
        private SsoManualGroupRoles m_SsoManualGroupRoles ;
        private SsoManualGroupPropertyValues m_SsoManualGroupPropertyValues ;

        #endregion

        #region Static Properties
        /// <summary>
        /// The static Property_ accessors expose the column names without needing an instance.
        /// </summary>
        public static String Property_ID
        {
            get { return MEMBER_ID; }
        }
        public static String Property_Name
        {
            get { return MEMBER_NAME; }
        }
        public static String Property_Description
        {
            get { return MEMBER_DESCRIPTION; }
        }
        public static String Property_IDParentManualGroup
        {
            get { return MEMBER_IDPARENTMANUALGROUP; }
        }
        public static String Property_AccountDisabled
        {
            get { return MEMBER_ACCOUNTDISABLED; }
        }
        public static String Property_Validity
        {
            get { return MEMBER_VALIDITY; }
        }
        #endregion

        #region DataObjectBase Members

        internal override System.Collections.Specialized.StringCollection DataMembers()
        {
            // Lists exactly the six columns that RefreshMember and UpdateMember handle.
            return new System.Collections.Specialized.StringCollection
            {
                MEMBER_ID,
                MEMBER_NAME ,
                MEMBER_DESCRIPTION ,
                MEMBER_IDPARENTMANUALGROUP ,
                MEMBER_ACCOUNTDISABLED ,
                MEMBER_VALIDITY ,
                
            };
        }

        #endregion

        #region ForceAdd
        protected internal SsoManualGroup(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }
        public override Guid Identification()
        {
            return this.m_ID;
        }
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
            return true;
        }
        internal override bool MultipleParentType()
        {
            return true;
        }


        public override string IdentificationName()
        {
            // The display name comes from m_Name after OnAccess, so it is an empty string until it
            // is set or loaded.
            this.OnAccess();
            return this.m_Name;
        }

        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }
        public static String ObjectName()
        {
            return CLASSNAME;
        }
        protected override void RefreshCollections()
        {
            // A group without an ID has no child rows to reload. Otherwise only the collections
            // already created are refreshed; a collection never opened loads fresh on its first
            // access.
            if (this.ID == Guid.Empty)
                return;
            if (this.m_SsoManualGroups  != null)
                this.m_SsoManualGroups.ForceRefresh();
            if (this.m_SsoManualUserManualGroups  != null)
                this.m_SsoManualUserManualGroups.ForceRefresh();
            if (this.m_SsoCustomGroupManualGroups  != null)
                this.m_SsoCustomGroupManualGroups.ForceRefresh();
            if (this.m_SsoCustomUserManualGroups  != null)
                this.m_SsoCustomUserManualGroups.ForceRefresh();
            if (this.m_SsoManualGroupRoles  != null)
                this.m_SsoManualGroupRoles.ForceRefresh();
            if (this.m_SsoManualGroupPropertyValues  != null)
                this.m_SsoManualGroupPropertyValues.ForceRefresh();
        }
        protected override bool MakeNameUnique()
        {
            return false;
        }
        protected internal override void Clear()
        {
            // Setting the child collections to null makes each getter build and initialize a new
            // collection on its next use. m_ID is not touched here.
            base.Clear();
            this.m_Name = String.Empty;
            this.m_Description = null;
            this.m_IDParentManualGroup = Guid.Empty;
            this.m_AccountDisabled = false;
            this.m_Validity  = null;
            this.m_SsoManualGroups  = null;
            this.m_SsoManualUserManualGroups  = null;
            this.m_SsoCustomGroupManualGroups  = null;
            this.m_SsoCustomUserManualGroups  = null;
            this.m_SsoManualGroupRoles  = null;
            this.m_SsoManualGroupPropertyValues  = null;
        }


        #region Lazy Loading Properties(Member Variables & Functions)
        internal override bool SupportLazyLoading()
        {
            // Lazy loading is off because RefreshMember copies every column, which is why LoadLazy
            // has nothing to load.
            return false;
        }
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            // Name is read with a plain cast and no DBNull check, so the row must carry a non-null
            // Name or the cast throws InvalidCastException.
            this.m_Name = (String)dr[MEMBER_NAME];
            if (!(dr["Description"] is DBNull))
            this.m_Description = (String)dr[MEMBER_DESCRIPTION];
            else
            this.m_Description  = null;
            // A null parent group is stored as Guid.Empty, the same value UpdateMember turns back
            // into DBNull.
            if (!(dr["IDParentManualGroup"] is DBNull))
            this.m_IDParentManualGroup = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPARENTMANUALGROUP].ToString());
            else
            this.m_IDParentManualGroup  = Guid.Empty;
            this.m_AccountDisabled = AlnoLix.Tools.DWConvertion.ToBoolean(dr[MEMBER_ACCOUNTDISABLED]);
            if (!(dr["Validity"] is DBNull))
            this.m_Validity = (String)dr[MEMBER_VALIDITY];
            else
            this.m_Validity  = null;
        }
        protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
        {
            // Each value goes into the slot of its column in dt. Every MEMBER_ column must exist
            // there, because IndexOf gives -1 for an unknown name.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
            // Guid.Empty means no parent group and is written as DBNull, so a top-level group
            // round-trips through RefreshMember unchanged.
            if (this.m_IDParentManualGroup == Guid.Empty)
                arr[dt.Columns.IndexOf(MEMBER_IDPARENTMANUALGROUP)] = System.DBNull.Value;
            else
                arr[dt.Columns.IndexOf(MEMBER_IDPARENTMANUALGROUP)] = this.m_IDParentManualGroup;
            arr[dt.Columns.IndexOf(MEMBER_ACCOUNTDISABLED)] = this.m_AccountDisabled;
            arr[dt.Columns.IndexOf(MEMBER_VALIDITY)] = this.m_Validity;
        }
        protected override void UpdateMemberFinished()
        {

        }


        protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
        {
            // Only the validity check remains here, because with lazy loading off there is nothing
            // to fetch.
            if (this.IsValid == false) return;
        }


        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            // Without recursion nothing is freed, because the group has no lazy members of its
            // own. With recursion, each child collection already created unloads its own lazy
            // data.
            if (recursive)
            {
                if (this.m_SsoManualGroups != null)
                    this.m_SsoManualGroups.UnloadLazyProperties(true);
                if (this.m_SsoManualUserManualGroups != null)
                    this.m_SsoManualUserManualGroups.UnloadLazyProperties(true);
                if (this.m_SsoCustomGroupManualGroups != null)
                    this.m_SsoCustomGroupManualGroups.UnloadLazyProperties(true);
                if (this.m_SsoCustomUserManualGroups != null)
                    this.m_SsoCustomUserManualGroups.UnloadLazyProperties(true);
                if (this.m_SsoManualGroupRoles != null)
                    this.m_SsoManualGroupRoles.UnloadLazyProperties(true);
                if (this.m_SsoManualGroupPropertyValues != null)
                    this.m_SsoManualGroupPropertyValues.UnloadLazyProperties(true);
            }
        }


        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // An invalid group returns true without saving itself or any child.
            if (this.IsValid)
            {
                // The group's own row is written first, and only when the group is checked out or
                // new. If that update fails, no child collection is saved.
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!this.Update(throwException)) return false;
                }
                // Property values and roles are saved whenever they exist. Custom group links,
                // custom user links, manual user links and sub-groups are saved only on a
                // recursive update. The first child that fails makes the whole call return false
                // and skips the rest.
                if (this.m_SsoManualGroupPropertyValues  != null && !this.m_SsoManualGroupPropertyValues.UpdateChilds(recursive, throwException))
                    return false;
                if (recursive && this.m_SsoCustomGroupManualGroups  != null && !this.m_SsoCustomGroupManualGroups.UpdateChilds(recursive, throwException))
                    return false;
                if (recursive && this.m_SsoCustomUserManualGroups  != null && !this.m_SsoCustomUserManualGroups.UpdateChilds(recursive, throwException))
                    return false;
                if (this.m_SsoManualGroupRoles  != null && !this.m_SsoManualGroupRoles.UpdateChilds(recursive, throwException))
                    return false;
                if (recursive && this.m_SsoManualUserManualGroups  != null && !this.m_SsoManualUserManualGroups.UpdateChilds(recursive, throwException))
                    return false;
                if (recursive && this.m_SsoManualGroups  != null && !this.m_SsoManualGroups.UpdateChilds(recursive, throwException))
                    return false;
            }
            return true;
        }
        #endregion

        #endregion

        #region Public Properties(all properties must be done in agro-mode)
        public Guid ID
        {
            get
            {
                // Unlike the other field getters, ID reads the field without calling OnAccess.
                return this.m_ID;
            }
        }
        public new SsoManualGroups Parent
        {
            get
            {
                this.OnAccess();
                // m_Parent is cast to SsoManualGroups, and a null parent gives null.
                return (SsoManualGroups)this.m_Parent;
            }
        }
        public SsoManualGroupHistories History
        {
            get
            {
                // The factory is asked for a history collection on every read; this object keeps
                // none of them.
                return this.Root().Factory.CreateSsoManualGroupHistories(this.Root(), this);
            }
        }
        public string Name 
        {
            get
            {
                this.OnAccess();
                return this.m_Name ;
            }
            set
            {
               
                // The refresh before writing runs only when the root allows it. If CanChange(true)
                // returns false, the value is not stored and nothing is marked changed.
                if (this.Root().AllowSetterToRefreshMember)
                    this.OnAccess();
                if (this.CanChange(true))
                {
                    m_Name = value;
                    this.SetChanged();
                }
            }
        }
        public string Description 
        {
            get
            {
                this.OnAccess();
                return this.m_Description ;
            }
            set
            {
               
                if (this.Root().AllowSetterToRefreshMember)
                    this.OnAccess();
                if (this.CanChange(true))
                {
                    m_Description = value;
                    this.SetChanged();
                }
            }
        }
        public Guid IDParentManualGroup 
        {
            get
            {
                this.OnAccess();
                return this.m_IDParentManualGroup ;
            }
            set
            {
               
                if (this.Root().AllowSetterToRefreshMember)
                    this.OnAccess();
                if (this.CanChange(true))
                {
                    
                    m_IDParentManualGroup = value;
                    this.SetChanged();
                }
            }
        }
        public bool AccountDisabled 
        {
            get
            {
                this.OnAccess();
                return this.m_AccountDisabled ;
            }
            set
            {
               
                if (this.Root().AllowSetterToRefreshMember)
                    this.OnAccess();
                if (this.CanChange(true))
                {
                    
                    m_AccountDisabled = value;
                    this.SetChanged();
                }
            }
        }
        public string Validity 
        {
            get
            {
                this.OnAccess();
                return this.m_Validity ;
            }
            set
            {
               
                if (this.Root().AllowSetterToRefreshMember)
                    this.OnAccess();
                if (this.CanChange(true))
                {
                    m_Validity = value;
                    this.SetChanged();
                }
            }
        }
        public SsoManualGroups SsoManualGroups 
        {
            get
            {
                // The collection is created only once the group has an ID; before that the getter
                // returns null.
                if (this.m_SsoManualGroups==null && this.Identification() != Guid.Empty)
                {
                    this.m_SsoManualGroups = this.Root().Factory.CreateSsoManualGroups(this, this.IsReadOnly);
                    // Sub-groups are the groups whose IDParentManualGroup equals this ID, which
                    // appears upper-cased in the where clause. For a new group, Init gets false as
                    // its second argument.
                    this.m_SsoManualGroups.Init(WC_PREFIX + "IDParentManualGroup='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
                }
                return this.m_SsoManualGroups;
            }
        }
        public SsoManualUserManualGroups SsoManualUserManualGroups 
        {
            get
            {
                if (this.m_SsoManualUserManualGroups==null && this.Identification() != Guid.Empty)
                {
                    this.m_SsoManualUserManualGroups = this.Root().Factory.CreateSsoManualUserManualGroups(this, this.IsReadOnly);
                    // Manual user links are filtered on IDManualGroup, as are the custom group
                    // links and custom user links.
                    this.m_SsoManualUserManualGroups.Init(WC_PREFIX + "IDManualGroup='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
                }
                return this.m_SsoManualUserManualGroups;
            }
        }
        public SsoCustomGroupManualGroups SsoCustomGroupManualGroups 
        {
            get
            {
                if (this.m_SsoCustomGroupManualGroups==null && this.Identification() != Guid.Empty)
                {
                    this.m_SsoCustomGroupManualGroups = this.Root().Factory.CreateSsoCustomGroupManualGroups(this, this.IsReadOnly);
                    this.m_SsoCustomGroupManualGroups.Init(WC_PREFIX + "IDManualGroup='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
                }
                return this.m_SsoCustomGroupManualGroups;
            }
        }
        public SsoCustomUserManualGroups SsoCustomUserManualGroups 
        {
            get
            {
                if (this.m_SsoCustomUserManualGroups==null && this.Identification() != Guid.Empty)
                {
                    this.m_SsoCustomUserManualGroups = this.Root().Factory.CreateSsoCustomUserManualGroups(this, this.IsReadOnly);
                    this.m_SsoCustomUserManualGroups.Init(WC_PREFIX + "IDManualGroup='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
                }
                return this.m_SsoCustomUserManualGroups;
            }
        }
        public SsoManualGroupRoles SsoManualGroupRoles 
        {
            get
            {
                if (this.m_SsoManualGroupRoles==null && this.Identification() != Guid.Empty)
                {
                    this.m_SsoManualGroupRoles = this.Root().Factory.CreateSsoManualGroupRoles(this, this.IsReadOnly);
                    // Roles and property values are filtered on IDCombAuthObj instead, the column
                    // that SsoManualGroupPropertyValues.Add fills with the parent's ID.
                    this.m_SsoManualGroupRoles.Init(WC_PREFIX + "IDCombAuthObj='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
                }
                return this.m_SsoManualGroupRoles;
            }
        }
        public SsoManualGroupPropertyValues SsoManualGroupPropertyValues 
        {
            get
            {
                if (this.m_SsoManualGroupPropertyValues==null && this.Identification() != Guid.Empty)
                {
                    this.m_SsoManualGroupPropertyValues = this.Root().Factory.CreateSsoManualGroupPropertyValues(this, this.IsReadOnly);
                    this.m_SsoManualGroupPropertyValues.Init(WC_PREFIX + "IDCombAuthObj='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
                }
                return this.m_SsoManualGroupPropertyValues;
            }
        }
        public ValidityDate ValidityDate
        {
            get
            {
                // Each read deserializes the Validity string into a new ValidityDate, so changing
                // the returned object alters nothing until it is assigned back.
                ValidityDate retVal = new ValidityDate();
                retVal.Deserialize(Validity);
                return retVal;
            }
            set
            {
                ValidityDate vDate = value;
                // Writing goes through the Validity setter, so the same CanChange and SetChanged
                // rules apply.
                Validity = vDate.Serialize();
            }
        }
        #endregion
    }
}
