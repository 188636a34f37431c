using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.LogAPI;
using AlnoLix.LogAPI.TransactionLog;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
    /// Contains all requested data of an SsoRoleAuthenticationObj (see ohter members of this Class).
	/// </summary>
    public class SsoCustomGroupRole : DataObjectBase
    {
        internal const string CLASSNAME = "SsoCustomGroupRole";
        internal const string OBJECT_TYPE = "SsoRoleAuthenticationObj";
        internal const bool OBJECTGROUP_SSO = true;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
		internal const string MEMBER_IDROLE = "IDRole";

		private Guid m_ID;
		private Guid m_IDCombAuthObj;
		private Guid m_IDRole;


		/// <summary>
		/// Provides the name of the unic ID.
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		/// <summary>
        /// Provides the name of the Member /SsoRoleAuthenticationObj.SsoCustomGroupID.
		/// </summary>
		public static string Property_IDCombAuthObj
		{
			get
			{
				return MEMBER_IDCOMBAUTHOBJ;
			}
		}
		/// <summary>
        /// Provides the name of the Member /SsoRoleAuthenticationObj.SsoRoleID.
		/// </summary>
		public static string Property_IDRole
		{
			get
			{
				return MEMBER_IDROLE;
			}
		}

		internal override StringCollection DataMembers()
		{
			StringCollection StrCol = new StringCollection();
			StrCol.AddRange(new string[]{	MEMBER_ID, 
											MEMBER_IDCOMBAUTHOBJ, 
											MEMBER_IDROLE});
			return StrCol;
		}
		
		protected internal SsoCustomGroupRole(DataCollectionBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}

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
			return true;
		}

		internal override bool MultipleParentType()
		{  
			return true;
		}

		public override string IdentificationName()
		{
			// This link record has no display name, so the empty string is returned by design.
			return string.Empty; // No IdentificationName for this object!
		}

		
		/// <summary>
		/// Returns the name of this class (DataObject.SsoRoleAuthenticationObj).<b><u>The returned type will be language independent by using DWResource</u></b> 
		/// </summary>
		/// <returns>The type of this class (DataObject.SsoRoleAuthenticationObj)</returns>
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

			// A new object with an empty ID has nothing stored yet to reload.
			if (this.ID == Guid.Empty)
			{
				//This is a new created object, so no Refresh is needed.
				return; 
			}
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Clears all data properties except ID.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDCombAuthObj = Guid.Empty;
			m_IDRole = Guid.Empty;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Initializes the Data of the Object with the values of the DataRow dr containing NZO data(FOR INTERNAL USE). 
		///		After that the Status is set to Stamp.
		/// </summary>
		/// <param name="dr">Data Row containing the DataDataObject</param>
		internal override void RefreshMember(DataRow dr)
		{

			// IDs are read through their string form, so the column may hold either a Guid or its
			// text.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());			
			m_IDCombAuthObj = DWConvertion.ToGuid(dr[MEMBER_IDCOMBAUTHOBJ].ToString());			
			m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());			
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each member is written at the column position looked up by name, so the table's
			// column order does not matter.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
		}

		protected override void UpdateMemberFinished()
		{

		}

		/// <summary>
		/// Lazy loading of columns.
		/// </summary>
		/// <param name="dr">Data Row containing the DataObject</param>
		/// <param name="refresh">true if, the needed Range-Property should be refreshed</param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (this.IsValid)
			{

			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{

		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				// Only checked-out or new objects are written; other valid objects are left
				// unchanged and count as success.
				if (this.IsCheckedout || this.IsNew)
				{
					if (!this.Update(throwException))
						return false;
				}
			}
			return true;
		}


		/// <summary>
        /// ID of the DataObject.SsoRoleAuthenticationObj as guid.
		/// </summary>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
        /// Gets the parent-SsoRoleAuthenticationObjs of this type (SsoRoleAuthenticationObj).
		/// </summary>
		/// <returns>the parent SsoRoleAuthenticationObjs of this type (SsoRoleAuthenticationObj)</returns>
        public SsoCustomGroupRoles Parent
		{
			get
			{
				OnAccess();
                return (SsoCustomGroupRoles)m_Parent;
			}
		}

		/// <summary>
        /// Gets the SsoRoleAuthenticationObj History of the current data.
		/// </summary>
		/// <returns>the history collection of SsoRoleAuthenticationObj</returns>
        public SsoCustomGroupRoleHistories History
		{
			get
			{
                return this.Root().Factory.CreateSsoCustomGroupRoleHistories(this.Root(), this);
			}
		}

		/// <summary>
        /// IDCombAuthObj of the DataObject.SsoRoleAuthenticationObj as guid.
		/// </summary>
        public Guid SsoCustomGroupID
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

		/// <summary>
        /// Gets or sets Property:/SsoRoleAuthenticationObj.SsoCustomGroupStrict .
		/// </summary>
		/// <value>value of type SsoCustomGroup</value>
		/// <returns>value of type SsoCustomGroup</returns>
		/// <exception cref="MemberValueShouldNotBeEmptyException">if value-setter should NOT set it to an empty DataObject</exception>
		/// <exception cref="EmptyMemberPropertyException">if value-getter is of type DataObject and is filled with an empty value</exception>
		/// <exception cref="InconsistentMemberPropertyException">if check for Root-Inconsistency within value-setter failed</exception>
		/// <exception cref="DWCoreEmptyArgumentException">if value-setter is set to an empty value</exception>
		/// <exception cref="ObjectOfCheckedOutCollectionHasToBeCheckedOutException">if an object of a checked-out-parent-collection itsself is not checked-out</exception>
		public SsoCustomGroup SsoCustomGroup
		{
			get
			{
				
				// An empty link ID throws instead of returning null.
				if (this.m_IDCombAuthObj != Guid.Empty)
				{
                    // The cache is tried first; on a miss a read-only-matching collection is
                    // loaded filtered to that one ID.
                    ITreeBase tb = this.Root().Cache.GetObject(this.m_IDCombAuthObj);
                    if (tb is SsoCustomGroup)
                        return (SsoCustomGroup)tb;
                    SsoCustomGroups newMemberArray = this.Root().Factory.CreateSsoCustomGroups(null, this.IsReadOnly);
                    newMemberArray.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDCombAuthObj.ToString().ToUpper() + "'");
                    return newMemberArray[this.m_IDCombAuthObj];
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoCustomGroup");
			}
			set
			{
				
				
				// The setter reloads members first only when the root allows it, so otherwise it
				// may overwrite unloaded data.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();


				if (CanChange(true))
				{
					if (value != null)
					{
						// The referenced group must belong to the same root; only its ID is
						// stored.
						if (this.Root() == value.Root())
                            m_IDCombAuthObj = value.Identification();
						else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
					} 
					else
						throw new DWCoreEmptyArgumentException("SsoCustomGroup");
					
					SetChanged();
				}
			}
		}

		/// <summary>
        /// SsoRoleID of the DataObject.SsoRoleAuthenticationObj as guid.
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
        /// Gets or sets Property:/SsoRoleAuthenticationObj.SsoRole .
		/// </summary>
		/// <value>value of type SsoRole</value>
		/// <returns>value of type SsoRole</returns>
		/// <exception cref="MemberValueShouldNotBeEmptyException">if value-setter should NOT set it to an empty DataObject</exception>
		/// <exception cref="EmptyMemberPropertyException">if value-getter is of type DataObject and is filled with an empty value</exception>
		/// <exception cref="InconsistentMemberPropertyException">if check for Root-Inconsistency within value-setter failed</exception>
		/// <exception cref="DWCoreEmptyArgumentException">if value-setter is set to an empty value</exception>
		/// <exception cref="ObjectOfCheckedOutCollectionHasToBeCheckedOutException">if an object of a checked-out-parent-collection itsself is not checked-out</exception>
		public SsoRole SsoRole
		{
			get
			{
				
				if (this.m_IDRole != Guid.Empty)
				{
                    // Same cache-then-load order as the group link, keyed by the role ID.
                    ITreeBase tb = this.Root().Cache.GetObject(this.m_IDRole);
                    if (tb is SsoRole)
                        return (SsoRole)tb;
                    SsoRoles newMemberArray = this.Root().Factory.CreateSsoRoles(null, this.IsReadOnly);
                    newMemberArray.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDRole.ToString().ToUpper() + "'");
                    return newMemberArray[this.m_IDRole];
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoRole");
			}
			set
			{
				
				
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();


				if (CanChange(true))
				{
					if (value != null)
					{
						// Roles from another root are refused, with both root IDs reported in the
						// exception.
						if (this.Root() == value.Root())
                            m_IDRole = value.Identification();
						else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
					} 
					else
						throw new DWCoreEmptyArgumentException("SsoRole");
					
					SetChanged();
				}
			}
		}
	}
}
