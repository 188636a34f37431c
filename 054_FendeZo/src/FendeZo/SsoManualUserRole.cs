/*
 * Represents one SSO link between a combined authentication object and a role, stored as two
 * foreign-key Guids beside the row's own ID. RefreshMember fills the three Guids from a DataRow,
 * and UpdateMember writes them back by column position after lazy loading. The SsoManualUser and
 * SsoRole getters turn the stored Guids into objects by loading a filtered collection. Their
 * setters accept only non-null objects from the same Root. The object type text returned by
 * ObjectType and ObjectName differs from the class name.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.ComLibrary;
using AlnoLix.ServerLibrary;
using AlnoLix.Runtime.Exceptions;
using AlnoLix.Resource;

namespace FendeZo
{
    /// <summary>
    /// Map of SSO role to authentication objects
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Guid("9259a7ee-de8d-44ab-b9fa-06962818aa5a")]
    [Description("Map of SSO role to authentication objects")]
    public class SsoManualUserRole : DataObjectBase
    {
        /// <summary>
        /// Object type text passed into the exceptions raised by the reference properties.
        /// </summary>
        internal const String OBJECT_TYPE = "SsoRoleAuthenticationObj"; // Name der Fachklasse
        /// <summary>
        /// Returned unchanged by IsSsoMember.
        /// </summary>
        internal const bool OBJECTGROUP_SSO = true;

        /// <summary>
        /// Column names read by RefreshMember and written by UpdateMember; IDCombAuthObj holds the
        /// linked SsoManualUser and IDRole holds the linked SsoRole.
        /// </summary>
        internal const String MEMBER_ID = "ID";
        internal const String MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
        internal const String MEMBER_IDROLE = "IDRole";

        private Guid m_ID;
        /// <summary>
        /// Guid.Empty in either reference means unset, and the matching getter then throws.
        /// </summary>
        private Guid m_IDCombAuthObj;
        private Guid m_IDRole;

        protected internal SsoManualUserRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}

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
                
        /// <summary>
        /// There is no name member, so the identification name is always empty, and no OnAccess
        /// call is made.
        /// </summary>
        [ComVisible(false)]
        public override string IdentificationName()
        {
            return String.Empty;
        }

        [ComVisible(false)]
        public override string ObjectType() 
        {
            return OBJECT_TYPE;		
        }

        /// <summary>
        /// <i>[.Net only] Returns the type name of the corresponding object.</i>
        /// </summary>
        [ComVisible(false)]
        public static string ObjectName() 
        { 
            return OBJECT_TYPE;		
        }

        protected override void RefreshCollections()
        {
            if (ID == Guid.Empty.ToString())
            {
                // Nothing to do
            }
			
        }
        
        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// After the base reset, both references return to Guid.Empty; m_ID is left unchanged.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDCombAuthObj = Guid.Empty;
            m_IDRole = Guid.Empty;
        }

        /// <summary>
        /// Each column is converted through its string form, so the row must contain all three
        /// columns; a missing one makes the DataRow indexer throw.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDCombAuthObj = DWConvertion.ToGuid(dr[MEMBER_IDCOMBAUTHOBJ].ToString());
            m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
        }

        /// <summary>
        /// Writes the three Guids into the caller's buffer at the positions IndexOf reports, after
        /// loading lazy members. dt must contain every column, or IndexOf yields -1.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            if (!LazyLoaded())
                LoadLazyProperties(true);            

            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (this.IsValid) {}
        }

        /// <summary>
        /// Only a valid object that is checked out or new is saved; anything else returns true, and
        /// false means Update failed.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (this.IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        #region IUserRole Members

        /// <summary>
        /// Returns the ID
        /// </summary>
        [Description("read-only ID of the data object")]
        [DispId(50000)]
        public string ID
        {
            // Default Guid text, lowercase with hyphens, read without OnAccess.
            get { return m_ID.ToString(); }
        }

        /// <summary>
        /// <i>Returns the parent object.</i>
        /// </summary>
        [Description("Returns the parent object.")]
        [DispId(50001)]
        public SsoManualUserRoles Parent 
        {
            get
            {
                OnAccess();
                // Throws InvalidCastException if the parent collection is not an
                // SsoManualUserRoles.
                return (SsoManualUserRoles)  m_Parent;
            }
        }
     
        /// <summary>
        /// return the SsoManualUserRoleHistories collection
        /// </summary>
        [Description("return the SsoManualUserRoleHistories collection")]
        [DispId(50002)]
        public SsoManualUserRoleHistories History
        {
            get
            {
                try
                {
                    // Builds and initialises a new history collection with this object on every
                    // read; failures are wrapped in COMTreeException.
                    SsoManualUserRoleHistories nc = new SsoManualUserRoleHistories(Root);
                    nc.Init(this);
                    return nc;
                }
                catch( Exception exc )
                {
                    throw new COMTreeException(exc);
                }
            }
        }
        
        /// <summary>
        /// Referenced ID of the authentication objects
        /// </summary>
        [Description("Referenced ID of the authentication objects")]
        [DispId(110)]
        public SsoManualUser SsoManualUser
        {
            get
            {
                try
                {
                    // Loads a fresh SsoManualUsers collection with no parent, keeping this
                    // object's read-only flag. The collection is filtered on the upper-cased Guid
                    // in quotes, and the item with that Guid is returned. An empty reference
                    // raises EmptyMemberPropertyException, wrapped like any other error.
                    if (m_IDCombAuthObj != Guid.Empty)
                    {
                        SsoManualUsers col = Root.Factory.CreateSsoManualUsers(null, IsReadOnly);
                        col.Init(WC_PREFIX + "ID='"+ m_IDCombAuthObj.ToString().ToUpper() +"'");
                        return col.ItemByGuid(m_IDCombAuthObj);
                    }
                    else
                        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoManualUser");
                }
                catch(Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
            set
            {
                try
                {
                    // When CanChange(true) is false, the value is ignored silently. Otherwise a
                    // null value raises DWCoreEmptyArgumentException and a user from another Root
                    // raises InconsistentMemberPropertyException with both CosIDs, and both are
                    // wrapped in COMTreeException.
                    if (CanChange(true)) 
                    {
                        if (value != null)
                        {
                            if (Root == value.Root)
                                m_IDCombAuthObj = value.Identification();
                            else
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                        }
                        else
                            throw new DWCoreEmptyArgumentException("SsoManualUser");

                        SetChanged();
                    }
                }
                catch(Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        /// <summary>
        /// Referenced ID of the role
        /// </summary>
        [Description("Referenced ID of the role")]
        [DispId(120)]
        public SsoRole SsoRole
        {
            get
            {
                try
                {
                    // Same lookup as SsoManualUser, but through an SsoRoles collection keyed on
                    // m_IDRole.
                    if (m_IDRole != Guid.Empty)
                    {
                        SsoRoles col = Root.Factory.CreateSsoRoles(null, IsReadOnly);
                        col.Init(WC_PREFIX + "ID='"+ m_IDRole.ToString().ToUpper() +"'");
                        return col.ItemByGuid(m_IDRole);
                    }
                    else
                        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoRole");
                }
                catch(Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
            set
            {
                try
                {
                    // Same checks as the SsoManualUser setter; only the role's Guid is kept, and
                    // SetChanged then marks the change.
                    if (CanChange(true)) 
                    {
                        if (value != null)
                        {
                            if (Root == value.Root)
                                m_IDRole = value.Identification();
                            else
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                        }
                        else
                            throw new DWCoreEmptyArgumentException("SsoRole");

                        SetChanged();
                    }
                }
                catch(Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }
        #endregion
    }
}
