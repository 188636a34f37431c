/*
 * Links one custom user to one role as a data object in the SSO group. The link is held as two
 * Guids, IDCombAuthObj and IDRole. RefreshMember reads the three columns named by the MEMBER_
 * constants from a DataRow, and UpdateMember writes them back into an object array by column
 * index. The navigation properties turn each id into an object, first through the root cache and
 * otherwise by loading a collection filtered on that id. Their setters require the same Root, pass
 * through CanChange and mark the object changed. Lazy loading is off, so a single row fills every
 * member.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    ///     Auto-generated class (Base class) for SsoCustomUserRole objects
    /// </summary>
    public class SsoCustomUserRole : DataObjectBase
    {
        #region Constants
        /// <summary>
        /// ObjectType() and ObjectName() both return OBJECT_TYPE, not CLASSNAME.
        /// </summary>
        internal const string CLASSNAME = "SsoCustomUserRole";
        internal const string OBJECT_TYPE = "SsoRoleAuthenticationObj";
        internal const bool OBJECTGROUP_SSO = true;
        /// <summary>
        /// These column names drive RefreshMember, UpdateMember, DataMembers, IdentificationColumn
        /// and the static Property_ accessors, so a renamed column needs only this change.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
        internal const string MEMBER_IDROLE = "IDRole";
        #endregion

        #region Property
        public static string Property_ID
        {
          get
          {
            return MEMBER_ID;
          }
        }
    
        public static string Property_IDCombAuthObj
        {
          get
          {
            return MEMBER_IDCOMBAUTHOBJ;
          }
        }
    
        public static string Property_IDRole
        {
          get
          {
            return MEMBER_IDROLE;
          }
        }
        #endregion

        #region Private fields

        private Guid m_ID;
        private Guid m_IDCombAuthObj;
        private Guid m_IDRole;

        #endregion Private fields
        
        #region Checked-out members and methods

        /// <summary>
        /// Builds a new collection on each call, holding the same three names that RefreshMember
        /// and UpdateMember use; a new column must be added in all three places.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            // Make sure that all data members are listed here
            StringCollection coll = new StringCollection();
            coll.Add(MEMBER_ID);
            coll.Add(MEMBER_IDCOMBAUTHOBJ);
            coll.Add(MEMBER_IDROLE);
            return (coll);
        }

        #endregion Checked-out members and methods
        #region Constructor and basic methods
        
        /// <summary>
        ///     Constructor for use by the Root class only - do NOT use it in your code.
        /// </summary>
        protected internal SsoCustomUserRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        { }
        
        /// <summary>
        ///     Returns the Primary Key of the object.
        /// </summary>
        public override Guid Identification()
        {
            // Returns m_ID as stored: Guid.Empty until RefreshMember or Identification(Guid) sets
            // it.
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

        /// <summary>
        /// Matches OBJECTGROUP_SSO, marking this type as part of the SSO group.
        /// </summary>
        internal override bool IsSsoMember()
        {
            return true;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// There is no name field, so the empty string is returned as the object's name.
        /// </summary>
        public override string IdentificationName()
        {
            return string.Empty;
        }
        #endregion Constructor and basic methods
        
        #region Public static methods and properties

        public override string ObjectType()
        {
            return (OBJECT_TYPE);
        }

        public static string ObjectName()
        {
            return (OBJECT_TYPE);
        }

        #endregion Public static methods and properties

        #region Private and internal methods

        protected override void RefreshCollections()
        {
            if (ID == Guid.Empty)
            {
            }
        }

        /// <summary>
        /// No name exists to make unique, so this always reports false.
        /// </summary>
        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Base state is cleared first, then both link ids are reset to Guid.Empty; m_ID is not
        /// reset here.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDCombAuthObj = Guid.Empty;
            m_IDRole = Guid.Empty;
       }

        /// <summary> 
        ///     Returns true if non-owner members exist.
        /// </summary>
        internal override bool SupportLazyLoading()
        {
            // False because all three members come from the row at once, so there is nothing left
            // to load lazily.
            return false;
        }

        #region Refresh and update related

        internal override void RefreshMember(DataRow dr)
        {
            // Each value goes through its string form before conversion, so the column may hold
            // either a Guid or its text.
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDCombAuthObj = DWConvertion.ToGuid(dr[MEMBER_IDCOMBAUTHOBJ].ToString());
            m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());


        }
        
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {            

            // dt must contain all three columns: IndexOf returns -1 for a missing one, and writing
            // arr[-1] throws IndexOutOfRangeException; arr must be sized to dt.Columns.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;            
            arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;            
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;            

        }
        
        protected override void UpdateMemberFinished()
        {            
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (!IsValid) { }
        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }

        /// <summary>
        /// This object has no child collections, so recursive is ignored. Update runs only when the
        /// object is valid and either checked out or new. False is returned only when Update fails;
        /// an invalid or unchanged object reports true.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }


        #endregion Refresh and update related

        #endregion Private and internal methods
        
        #region Public methods and properties
        
        /// <summary>
        /// Identification
        /// </summary>
        public Guid ID
        {		
            // Unlike Parent, this getter does not call OnAccess and returns the field directly.
            get
            {
                return m_ID;
            }
        }

        /// <summary>
        /// The reference to the collection containing this element
        /// </summary>
        public SsoCustomUserRoles Parent
        {
            get 
            {
                // OnAccess runs before the cast, and the cast expects the owning collection to be
                // a SsoCustomUserRoles.
                OnAccess();
                return (SsoCustomUserRoles)m_Parent;
            }
        }

		        /// <summary>
        ///     Returns a collection of all versions of this object.
        /// </summary>
        public SsoCustomUserRoleHistories History
        {
            get
            {
				// A new history collection is built through the factory on every read, so repeated
				// reads are not cached.
				return Root().Factory.CreateSsoCustomUserRoleHistories(Root(), this);
            }
        }        
        #region IDCombAuthObj / SsoCustomUser
        
        /// <summary>
        /// Raw id of the linked user; the internal setter skips CanChange and SetChanged, so it
        /// does not mark the object changed.
        /// </summary>
        public Guid SsoCustomUserID
        {
            get
            {
                return m_IDCombAuthObj;
            }
            internal set
            {                
                m_IDCombAuthObj = value;
            }
        }

        public SsoCustomUser SsoCustomUser
        {
            get
            {                
                // An empty id throws EmptyMemberPropertyException. Otherwise a cached
                // SsoCustomUser is returned if the cache holds one; a cached object of another
                // type falls through to the query.
                if (m_IDCombAuthObj != System.Guid.Empty)
                {
                    Tree.ITreeBase itemnode = Root().Cache.GetObject(m_IDCombAuthObj);

                    if (itemnode is Tree.SsoCustomUser)
                    {
                        return (Tree.SsoCustomUser)itemnode;
                    }

                    // Fallback loads a collection with the same read-only flag, filtered by
                    // WC_PREFIX plus ID='<guid in upper case>', and indexes it by the id.
                    SsoCustomUsers colObj = Root().Factory.CreateSsoCustomUsers(null, IsReadOnly);
                    colObj.Init(WC_PREFIX + "ID='" + m_IDCombAuthObj.ToString().ToUpper() + "'");
                    return colObj[m_IDCombAuthObj];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoCustomUser");
            }
            set
            {                
                // Refresh is optional, depending on AllowSetterToRefreshMember. When CanChange
                // returns false nothing is assigned. Null throws DWCoreEmptyArgumentException, and
                // a value from another Root throws InconsistentMemberPropertyException carrying
                // both CosIDs. SetChanged runs only after a successful assignment.
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDCombAuthObj = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(
                                InconsistentMemberPropertyException.Property.Root,
                                ObjectType(),
                                Root().CosID,
                                value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoCustomUser");
                    }
                    SetChanged();
                }
            }
        }
        #endregion
        
        #region IDRole / SsoRole
        
        /// <summary>
        /// Same pattern as SsoCustomUserID: raw role id, and the internal setter leaves the change
        /// state untouched.
        /// </summary>
        public Guid SsoRoleID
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
        /// Resolves the role exactly as SsoCustomUser resolves the user: empty id throws, then the
        /// cache, then a one-id query on SsoRoles.
        /// </summary>
        public SsoRole SsoRole
        {
            get
            {                
                if (m_IDRole != System.Guid.Empty)
                {
                    Tree.ITreeBase itemnode = Root().Cache.GetObject(m_IDRole);

                    if (itemnode is Tree.SsoRole)
                    {
                        return (Tree.SsoRole)itemnode;
                    }

                    SsoRoles colObj = Root().Factory.CreateSsoRoles(null, IsReadOnly);
                    colObj.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
                    return colObj[m_IDRole];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoRole");
            }
            set
            {                
                // Same checks and order as the SsoCustomUser setter, applied to m_IDRole.
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDRole = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(
                                InconsistentMemberPropertyException.Property.Root,
                                ObjectType(),
                                Root().CosID,
                                value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoRole");
                    }
                    SetChanged();
                }
            }
        }
        #endregion

        #endregion Public methods and properties

    }
}
