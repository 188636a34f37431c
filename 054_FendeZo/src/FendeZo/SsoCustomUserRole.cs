/*
 * Links an SSO authentication object to an SSO role through two stored GUIDs, and is itself
 * identified by m_ID. The base class drives persistence: RefreshMember reads the three GUID
 * columns from a data row, and UpdateMember writes them back into a row array by column name. The
 * SsoCustomUser and SsoRole getters resolve the stored GUID on every access by building a new
 * filtered collection through Root.Factory. Their setters accept only a non-null object from the
 * same Root, store its identification and call SetChanged. The type has no lazy fields, no child
 * collections and no name.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo
{
	/// <summary>Map of SSO role to authentication objects
	/// </summary>
    ///
	[Guid("47e639e9-3dc0-4133-b302-26e7f351e19b")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("Map of SSO role to authentication objects")]
	public class SsoCustomUserRole : DataObjectBase
	{
		internal const string OBJECT_TYPE = "SsoRoleAuthenticationObj";		// Klassen-Kennung in Datenbank
		internal const bool OBJECTGROUP_SSO = true;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
		internal const string MEMBER_IDROLE = "IDRole";
		/// <summary>
		/// Identification of this link row; it is read from the ID column and is not reset by
		/// Clear.
		/// </summary>
		private System.Guid m_ID;
		/// <summary>
		/// Identification of the referenced authentication object; Guid.Empty means not set, and
		/// the getter then throws.
		/// </summary>
		private System.Guid m_IDCombAuthObj;
		private System.Guid m_IDRole;

		/// <summary>
		/// Parent is the owning collection and ReadOnly is passed to the base, which CanChange
		/// presumably consults before setters apply.
		/// </summary>
		protected internal SsoCustomUserRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}


		#region internal Type processing
		
		[ComVisible(false)]
		override public System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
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

		[ComVisible(false)]
		override public string IdentificationName()
		{
			// Returns an empty string because the row has no name column; only the GUID identifies
			// it.
			return string.Empty;
		}

		[ComVisible(false)]
		override public string ObjectType()
		{
			// Returns the same text as OBJECT_TYPE and ObjectName; this is the type key used when
			// loading history and related data.
			return "SsoRoleAuthenticationObj";
		}

		[ComVisible(false)]
		public static string ObjectName()
		{
			return "SsoRoleAuthenticationObj";
		}
		
									
		protected override void RefreshCollections()
		{
		}
		
		protected override bool MakeNameUnique()
		{
			// no unique name check here.
			return false;
		}


		/// <summary>
		/// After the base reset, both references become Guid.Empty (new Guid() is all zeros), so
		/// the getters throw until a setter or RefreshMember assigns them.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDCombAuthObj = new System.Guid();
			m_IDRole = new System.Guid();
		}

		
		/// <summary>
		/// Each cell is converted through its string form, so the GUID columns may arrive as Guid
		/// values or as text.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDCombAuthObj = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDCOMBAUTHOBJ].ToString());
			m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
		}

		
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Loads lazy properties before the values are copied; this type keeps nothing lazy, so
			// the call serves the base class's bookkeeping.
			if (!LazyLoaded())
				LoadLazyProperties(true);

			// IndexOf looks up the column by name and returns -1 when it is missing, which would
			// make the array write throw IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
		}

		
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (this.IsValid)
			{
			}
		}

		// Try to update the data object if necessary
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is checked out or new is saved; the recursive flag has no
			// effect because there are no child collections. False comes back only when Update
			// reports failure without throwing.
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					if (!Update(throwException))
						return false;
				}
			}
			return true;
		}
		#endregion internal Type processing

		#region Public Properties
		/// <summary>read-only ID of the data object
		/// </summary>
		///
		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID
		{
			get
			{
				// Uses the default Guid format, lower-case with hyphens, unlike the upper-case
				// text used in the lookup filters.
				return m_ID.ToString();
			}
		}


		/// <summary>Returns the parent object.
		/// </summary>
		///
		[DispId(50001)]
		[Description("Returns the parent object.")]
		new public SsoCustomUserRoles Parent
		{
			get
			{
				OnAccess();
				return (SsoCustomUserRoles)m_Parent;
			}
		}

		
		/// <summary>return the SsoCustomUserRoleHistories collection
		/// </summary>
		///
		[DispId(50002)]
		[Description("return the SsoCustomUserRoleHistories collection")]
		public SsoCustomUserRoleHistories History
		{
			get
			{
				try
				{
					// A new collection is built and queried on every access, so callers get a
					// fresh snapshot and nothing is cached here.
					SsoCustomUserRoleHistories hists = new SsoCustomUserRoleHistories(Root);
					hists.Init(this);
					return hists;
				}
				catch (System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}



		
		/// <summary>Referenced ID of the authentication objects
		/// </summary>
		///
		[DispId(110)]
		[Description("Referenced ID of the authentication objects")]
		public SsoCustomUser SsoCustomUser
		{
			get 
			{
				try
				{
					// An unset reference throws EmptyMemberPropertyException, which the catch
					// below rewraps, so every failure of this getter reaches the caller as
					// COMTreeException.
					if (m_IDCombAuthObj != System.Guid.Empty)
					{
						SsoCustomUsers list = Root.Factory.CreateSsoCustomUsers(null, this.IsReadOnly);
						// Builds a filter made of WC_PREFIX followed by ID='<upper-case GUID>' so
						// the new list loads only the referenced row, and ItemByGuid then picks it
						// out.
						list.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDCombAuthObj.ToString().ToUpper() + "'");
						return (list.ItemByGuid( m_IDCombAuthObj ));
					}
					throw new EmptyMemberPropertyException(ObjectType(), this.Identification(), "SsoCustomUser");
				}
				catch(System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set 
			{
				try
				{
                    // When CanChange(true) returns false, nothing is stored and SetChanged is not
                    // called.
                    if (this.CanChange(true))
                    {
						if(value != null)
                        {
                            // The assigned object must come from the same Root; otherwise the
                            // exception reports the CosID of both roots.
                            if (Root == value.Root)
                            {
						        m_IDCombAuthObj = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                            }
                        }
                        else
                        {
                            throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoCustomUser");
                        }
						// Reached only after a successful assignment, because the null and
						// foreign-root cases throw first.
						SetChanged();
					}
				}
				catch(System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		
		/// <summary>Referenced ID of the role
		/// </summary>
		///
		[DispId(120)]
		[Description("Referenced ID of the role")]
		public SsoRole SsoRole
		{
			get 
			{
				try
				{
					// Same resolution as SsoCustomUser: a fresh SsoRoles list filtered to the
					// upper-cased m_IDRole, or EmptyMemberPropertyException when it is Guid.Empty.
					if (m_IDRole != System.Guid.Empty)
					{
						SsoRoles list = Root.Factory.CreateSsoRoles(null, this.IsReadOnly);
						list.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						return (list.ItemByGuid( m_IDRole ));
					}
					throw new EmptyMemberPropertyException(ObjectType(), this.Identification(), "SsoRole");
				}
				catch(System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set 
			{
				try
				{
                    if (this.CanChange(true))
                    {
						if(value != null)
                        {
                            if (Root == value.Root)
                            {
						        // Stores only the role's GUID; the SsoRole object itself is not
						        // kept, and the getter looks it up again later.
						        m_IDRole = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID );
                            }
                        }
                        else
                        {
                            throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoRole");
                        }
						SetChanged();
					}
				}
				catch(System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}


		#endregion Public Properties
    }
}
